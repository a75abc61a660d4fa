/*
 * Helpers for a Solid Edge add-in that match assembly occurrences by name or by a "name=value"
 * filter and resolve occurrence file names. They also find an open document or open it from disk,
 * and force out-of-date referenced files to load. They read document and occurrence properties
 * into PropertyItem lists. OccurrenceFilterMatch falls back through occurrence properties,
 * document variables and GetPropertyValue, and the GetProperties overloads all end in the document
 * overload, which classifies each value with GetPropertyType. Several methods change the shared
 * application flags DisplayAlerts, DelayCompute and ScreenUpdating around their work and set them
 * back in finally blocks.
 */
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows;
using System.Windows.Forms;
using SE_Property = SolidEdge.Framework.Interop.Property;
using SE_Properties = SolidEdge.Framework.Interop.Properties;
using ASO_Property = SolidEdge.Assembly.Interop.AssemblyProperty;
using ASO_Properties = SolidEdge.Assembly.Interop.AssemblyProperties;
using VB = Microsoft.VisualBasic;
using System.Runtime.InteropServices;
using SolidEdge.PropAuto.Interop;
using SE_Windows = SolidEdge.Framework.Interop.Windows;
using System.IO;
using SysWin = System.Windows;
using SEDraft = SolidEdge.Draft.Interop;
using RDVB = GardeFen.VisualBasic.Utility;
using System.Runtime.InteropServices.ComTypes;

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        /// <summary>
        /// True when the suboccurrence name equals name under SafeUtil.IsSameString, or, for names
        /// containing "/", when its model moniker does; a null suboccurrence or an empty name gives
        /// false.
        /// </summary>
        public static bool OccurrenceNameMatch(SolidEdge.Assembly.Interop.SubOccurrence subocc, string name)
        {
            if (subocc == null)
                return false;
            // check name
            if (String.IsNullOrEmpty(name))
                return false;
            // get subocc name
            var soccName = subocc.Name;
            // A null Name is read once more after WaitForIdle; if it is still null the comparison
            // below simply runs with null.
            if (null == soccName)
            {
                WaitForIdle(subocc.Application);
                soccName = subocc.Name; // retry
            }

            if (SafeUtil.IsSameString(soccName, name))
                return true;

            // Only names containing a slash pay for the moniker lookup, so plain names never reach
            // GetModelMoniker.
            if (name.Contains("/"))
            {
                // get occurrence moniker
                soccName = GetModelMoniker(subocc, true);
                if (SafeUtil.IsSameString(soccName, name))
                    return true;
            }

            // fail of all else
            return false;
        }

        /// <summary>
        /// An empty filter matches any non-null occurrence; a filter that SafeUtil.Split cannot
        /// split at "=" matches nothing. For "Material=Steel" the value is compared first against
        /// the occurrence property Material, then the document variable Material, then
        /// GetPropertyValue for Material; the first equal value returns true.
        /// </summary>
        public static bool OccurrenceFilterMatch(object occObj, string filter)
        {
            if (occObj == null)
                return false;
            // null filter expression (no filter)
            if (String.IsNullOrEmpty(filter))
                return true;

            if (SafeUtil.Split(filter, "=", out string propName, out string propValue))
            {
                var propCheckValue = string.Empty;

                // The document is resolved up front because both fallbacks below read from it, not
                // from the occurrence.
                var doc = GetOccurrenceDocument(occObj);
                propCheckValue = GetOccurrenceProperty(occObj, propName);

                // string comparison of value string, trimmed and case ignored
                if (SafeUtil.IsSameString(propCheckValue, propValue))
                    return true;
                // check as variables if premise property name is not found
                var varValue = GetVariableValue(doc, propName);
                if (SafeUtil.IsSameString(varValue, propValue))
                    return true;

                var propValuev = GetPropertyValue(doc, propName);
                if (SafeUtil.IsSameString(propValuev, propValue))
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Tries OccurrenceFileName first and then the FullName of the occurrence document; an
        /// exception from either attempt is swallowed, and null comes back only when both fail.
        /// </summary>
        public static string GetOccurrenceFileName(SolidEdge.Assembly.Interop.Occurrence occ)
        {
            if (occ == null)
                return null;

            try
            {
                return occ.OccurrenceFileName;
            }
            catch
            {
            }
            try
            {
                return ((SolidEdge.Framework.Interop.SolidEdgeDocument)occ.OccurrenceDocument).FullName;
            }
            catch
            {
            }
            return null;
        }

        /// <summary>
        /// Same two-step lookup as the Occurrence overload, using the suboccurrence file name and
        /// suboccurrence document.
        /// </summary>
        public static string GetOccurrenceFileName(SolidEdge.Assembly.Interop.SubOccurrence subocc)
        {
            if (subocc == null)
                return null;

            try
            {
                return subocc.SubOccurrenceFileName;
            }
            catch
            {
            }
            try
            {
                return ((SolidEdge.Framework.Interop.SolidEdgeDocument)subocc.SubOccurrenceDocument).FullName;
            }
            catch
            {
            }
            return null;
        }

        /// <summary>
        /// A null document passes through the cast as null; an open document of another kind makes
        /// the cast throw InvalidCastException.
        /// </summary>
        public static SolidEdge.Draft.Interop.DraftDocument GetDraftDocumentFromFile(SolidEdge.Framework.Interop.Application seApp, string file, OpenModeEnum OpenMode, out bool HasBeenOpened)
        {
            var doc = GetDocumentFromFile(seApp, file, OpenMode, out HasBeenOpened);
            return (SolidEdge.Draft.Interop.DraftDocument)doc;
        }

        /// <summary>
        /// Open documents are matched by file name only, case-insensitively, so "C:\a\Part.par"
        /// finds an open "D:\b\PART.PAR"; the first match in Documents order wins and HasBeenOpened
        /// stays false.
        /// </summary>
        public static SolidEdge.Framework.Interop.SolidEdgeDocument GetDocumentFromFile(this SolidEdge.Framework.Interop.Application seApp, string file, OpenModeEnum OpenMode, out bool HasBeenOpened)
        {
            HasBeenOpened = false;
            var filename = System.IO.Path.GetFileName(file);

            foreach (SolidEdge.Framework.Interop.SolidEdgeDocument doc in seApp.Documents)
            {
                var docfilename = System.IO.Path.GetFileName(doc.FullName);
                if (String.Compare(docfilename, filename, ignoreCase: true) == 0)
                {
                    return doc;
                }
            }

            // With LocateOnly, a document that is not already open yields null and the file is never
            // checked for existence.
            if (OpenMode != OpenModeEnum.LocateOnly)
            {
                // A missing file throws before DisplayAlerts or any other application setting is
                // touched.
                if (!System.IO.File.Exists(file))
                {
                    throw new System.IO.FileNotFoundException();
                }

                try
                {
                    SolidEdge.Framework.Interop.SolidEdgeDocument doc = null;
                    // Alerts are off during Open; the finally below sets DisplayAlerts to true
                    // whatever its earlier value was.
                    seApp.DisplayAlerts = false;

                    // The three modes are checked in turn; any other non-LocateOnly mode opens
                    // nothing and returns null with HasBeenOpened set to true.
                    if (OpenMode == OpenModeEnum.LoadVisibleIfMissing)
                    {
                        doc = (SolidEdge.Framework.Interop.SolidEdgeDocument)seApp.Documents.Open(file);
                    }
                    if (OpenMode == OpenModeEnum.LoadHiddenIfMissing)
                    {
                        doc = (SolidEdge.Framework.Interop.SolidEdgeDocument)seApp.Documents.Open(file, 8);
                    }
                    if (OpenMode == OpenModeEnum.LoadUnactivatedIfMissing)
                    {
                        doc = (SolidEdge.Framework.Interop.SolidEdgeDocument)seApp.Documents.Open(file, 8);

                        // show to activate and render if not activated
                        if (doc != null)
                        {
                            // Both flags are captured here so the finally can put them back even
                            // if activation throws.
                            var _ScreenUpdating = seApp.ScreenUpdating;
                            var _DelayCompute = seApp.DelayCompute;
                            try
                            {
                                // stop background compute
                                _ScreenUpdating = seApp.ScreenUpdating;
                                seApp.DelayCompute = false;
                                seApp.ScreenUpdating = true;
                                seApp.DoIdle();
                                // activate window (maximized)
                                object item = doc.Windows.Item(1);
                                // WindowState is set through reflection on the late-bound window
                                // object, with the value 2.
                                item.GetType().InvokeMember("WindowState", BindingFlags.SetProperty, null, item, new object[] { 2 });
                                // do idle 
                                Thread.Sleep(50);
                                seApp.DoIdle();
                                Thread.Sleep(50);
                            }
                            catch
                            {
                            }
                            finally
                            {
                                // restore 
                                seApp.DelayCompute = _DelayCompute;
                                seApp.ScreenUpdating = _ScreenUpdating;
                            }
                        }
                    }

                    return doc;
                }
                catch (Exception ex)
                {
                    // An error from Open goes back to the caller after the finally has reset
                    // DisplayAlerts.
                    throw ex;
                }
                finally
                {
                    // Set in finally, so it is true on every path that reached the open attempt.
                    HasBeenOpened = true;
                    seApp.DisplayAlerts = true;
                }

            }
            return null;
        }
        /// <summary>
        /// Returns the first assembly in Documents order whose InPlaceActivated is false, skipping
        /// non-assembly documents; null when seApp is null or no such assembly is open.
        /// </summary>
        public static SolidEdge.Assembly.Interop.AssemblyDocument GetFirstNotInPlaceActivatedAssembly(SolidEdge.Framework.Interop.Application seApp)
        {
            if (seApp == null)
                return null;
            foreach (SolidEdge.Framework.Interop.SolidEdgeDocument doc in seApp.Documents)
            {
                if (!IsAssemblyDocument(doc))
                    continue;
                var asmDoc = AsAssemblyDocument(doc);
                if (asmDoc.InPlaceActivated)
                    continue;
                return asmDoc;
            }
            return null;
        }
        /// <summary>
        /// Asks the context's assembly for its files to update, opens each one, then closes and
        /// releases it, which brings the referenced files in. Returns true if at least one file
        /// opened. context, seApp and asmDoc must be non-null. DelayCompute and DisplayAlerts are
        /// restored to their earlier values in the finally block.
        /// </summary>
        public static bool UpdateAllDirtyDocuments(SolidEdgeUtil.SolidEdgeContext context)
        {
            SolidEdge.Framework.Interop.Application oApp = context.seApp;
            SolidEdge.Assembly.Interop.AssemblyDocument oDoc = context.asmDoc;

            bool hasDoc = false;
            bool delayCompute = oApp.DelayCompute;
            // make sure that we don't do an update while we are
            // trying to do an update. Some documents get
            // opened, making it look as if updates were pending! 
            oApp.DelayCompute = true;
            bool displayAlerts = oApp.DisplayAlerts;
            oApp.DisplayAlerts = false;

            try
            {
                // Only a placeholder for the out argument; GetFilesToUpdate replaces it, and an
                // empty result skips the loop and returns false.
                Array fileList = Array.CreateInstance(typeof(string), 0);
                oDoc.InterDocumentUpdate.GetFilesToUpdate(out fileList, Type.Missing);
                foreach (string occFile in fileList)
                {
                    try
                    {
                        // open as unactivated
                        SolidEdgeDocument soccDoc = (SolidEdgeDocument)oApp.Documents.Open(occFile, 8);
                        if (soccDoc != null)
                        {
                            hasDoc = true;
                            // The document is closed again right away, passing false, and its COM
                            // reference released so each file is open only while it is loaded.
                            soccDoc.Close(false);
                            RDVB.InteropUtility.SafeReleaseComObject(ref soccDoc);
                        }
                    }
                    catch
                    {
                    }
                }
            }
            finally
            {
                oApp.DelayCompute = delayCompute;
                oApp.DisplayAlerts = displayAlerts;
            }
            return hasDoc;
        }
        /// <summary>
        /// Internal components have no separate document, so they yield an empty list rather than
        /// null; a null occurrence yields null.
        /// </summary>
        public static List<PropertyItem> GetProperties(SolidEdge.Assembly.Interop.Occurrence occ, IEnumerable<string> excludedCategories, IEnumerable<string> excludedProps, bool stringOnly, bool enumOnly)
        {
            if (occ == null)
                return null;

            if (occ.IsInternalComponent)
                return new List<PropertyItem>();

            SolidEdge.Framework.Interop.SolidEdgeDocument doc = (SolidEdge.Framework.Interop.SolidEdgeDocument)occ.OccurrenceDocument;
            return GetProperties(doc, excludedCategories, excludedProps, stringOnly, enumOnly);
        }

        /// <summary>
        /// Walks every property set, using the set name as Category and skipping excluded sets by
        /// case-insensitive name. With enumOnly, five known sets contribute only fixed items read
        /// by ID and skip full enumeration. Every other set is enumerated property by property.
        /// Returns null for a null document and an empty list when there are no sets.
        /// </summary>
        public static List<PropertyItem> GetProperties(SolidEdge.Framework.Interop.SolidEdgeDocument doc, IEnumerable<string> excludedCategories, IEnumerable<string> excludedProps, bool stringOnly, bool enumOnly)
        {
            if (doc == null)
                return null;

            var props = new List<PropertyItem>();

            SolidEdge.Framework.Interop.PropertySets propss = doc.Properties;
            if (propss == null || propss.Count == 0)
                return props;

            foreach (SolidEdge.Framework.Interop.Properties propset in propss)
            {
                var category = propset.Name;
                if (excludedCategories != null && excludedCategories.Contains(category, StringComparer.OrdinalIgnoreCase))
                    continue;

                if (enumOnly)
                {
                    // for these categories, exploit only enumerated properties, one by one
                    switch (category.ToLowerInvariant())
                    {
                        case "summaryinformation":
                            {
                                // Author, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Author", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoAuthor)) });
                                // Title, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Title", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoTitle)) });
                                // Subject, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Subject", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoSubject)) });
                                // Comments, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Comments", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoComments)) });
                                // Keywords, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Keywords", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoKeyWords)) });
                                continue;
                            }
                        case "documentsummaryinformation":
                            {
                                // Category, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Category", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoTitle)) });
                                // Company, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Company", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoWordCount)) });
                                continue;
                            }
                        case "extendedsummaryinformation":
                            {
                                // Username, string, probably
                                props.Add(new PropertyItem() { Category = category, Name = "Username", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoLastAuthor)) });
                                // Status, string, probably
                                props.Add(new PropertyItem() { Category = category, Name = "Status", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoTemplate)) });
                                continue;
                            }
                        case "projectinformation":
                            {
                                // DocumentNumber, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "DocumentNumber", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoTitle)) });
                                // Revision, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Revision", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoSubject)) });
                                // ProjectName, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "ProjectName", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoAuthor)) });
                                continue;
                            }
                        case "mechanicalmodeling":
                            {
                                // Material, string, maybe
                                props.Add(new PropertyItem() { Category = category, Name = "Material", Value = GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoSubject)) });
                                continue;
                            }
                    }
                }

                // Each property's type decides whether stringOnly drops it and how its value is
                // turned into text.
                foreach (SE_Property prop in propset)
                {
                    var propName = prop.Name;
                    var valueObj = GetPropValueObj(prop);
                    var propType = GetPropertyType(prop);
                    if (stringOnly)
                    {
                        if (propType != PropertyItem.EPropertyDataType.text)
                            continue;
                    }
                    // For text and boolean types the value's own ToString is used, and a null
                    // value stays null.
                    var propValue = valueObj?.ToString();
                    // convert time/date and numbers in an invariant culture
                    switch (propType)
                    {
                        // Invariant formatting gives the same text on every locale, e.g. 2.5
                        // becomes "2.5" and not "2,5"; a null numeric value converts to 0 and
                        // becomes "0".
                        case PropertyItem.EPropertyDataType.numeric:
                            propValue = Convert.ToDouble(valueObj).ToString(CultureInfo.InvariantCulture);
                            break;
                        case PropertyItem.EPropertyDataType.date:
                            // Dates use the invariant general pattern MM/dd/yyyy HH:mm:ss; a null
                            // value converts to DateTime.MinValue.
                            propValue = Convert.ToDateTime(valueObj).ToString(CultureInfo.InvariantCulture);
                            break;
                    }

                    // The exclusion test compares property names case-insensitively after the
                    // value has already been read and converted.
                    if (excludedProps != null && excludedProps.Contains(propName, StringComparer.OrdinalIgnoreCase))
                        continue;

                    props.Add(new PropertyItem() { Category = category, Name = propName, Value = propValue, Type = propType });

                    // Each property wrapper is released once its values are copied into the
                    // PropertyItem, and the set and collection wrappers are released after their
                    // loops.
                    Marshal.ReleaseComObject(prop);

                }
                Marshal.ReleaseComObject(propset);
            }
            Marshal.ReleaseComObject(propss);

            return props;
        }

        /// <summary>
        /// Dispatches on the runtime type: Occurrence directly, SubOccurrence through
        /// ThisAsOccurrence, and SolidEdgeDocument to the document overload. Null gives null and
        /// any other object throws ArgumentException.
        /// </summary>
        public static List<PropertyItem> GetProperties(object genericdoc, IEnumerable<string> excludedCategories, IEnumerable<string> excludedProps, bool stringOnly, bool enumOnly)
        {
            if (genericdoc == null)
                return null;

            if (genericdoc is SolidEdge.Assembly.Interop.Occurrence occ)
                return GetProperties(occ, excludedCategories, excludedProps, stringOnly, enumOnly);
            else if (genericdoc is SolidEdge.Assembly.Interop.SubOccurrence subocc)
                return GetProperties(subocc.ThisAsOccurrence, excludedCategories, excludedProps, stringOnly, enumOnly);
            else if (genericdoc is SolidEdge.Framework.Interop.SolidEdgeDocument doc)
                return GetProperties(doc, excludedCategories, excludedProps, stringOnly, enumOnly);

            throw new ArgumentException("GetProperties: Invalid genericdoc passed.");
        }

        /// <summary>
        /// Searches the "Custom" set by name with SafeUtil.IsSameString. If nothing matches, the
        /// aliases partnumber, partnum, docnum and item, and also rev and prj, read fixed IDs from
        /// "ProjectInformation". Unknown names, and any exception such as a missing set, give null.
        /// </summary>
        public static string GetPropertyValue(SolidEdge.Framework.Interop.SolidEdgeDocument doc, string propName)
        {
            if (doc == null)
                return null;

            // empty
            if (String.IsNullOrEmpty(propName))
                return null;

            SolidEdge.Framework.Interop.PropertySets propss = null;
            SolidEdge.Framework.Interop.Properties propset = null;
            try
            {
                propss = doc.Properties;
                propset = (SolidEdge.Framework.Interop.Properties)propss.Item("Custom");
                foreach (SolidEdge.Framework.Interop.Property prop in propset)
                {
                    if (SafeUtil.IsSameString(prop.Name, propName))
                    {
                        return GetPropValue(prop);
                    }
                }
                // Aliases are matched lowercased, so "PartNumber" and "PARTNUM" both read the
                // document number; a Custom property with the same name is found first and takes
                // precedence.
                switch (propName.ToLowerInvariant())
                {
                    // try to get project information
                    case "partnumber":
                    case "partnum":
                    case "docnum":
                    case "item":
                        propset = (SolidEdge.Framework.Interop.Properties)propss.Item("ProjectInformation");
                        return GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoTitle)); // Document Number
                    case "rev":
                        propset = (SolidEdge.Framework.Interop.Properties)propss.Item("ProjectInformation");
                        return GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoSubject)); // Revision
                    case "prj":
                        propset = (SolidEdge.Framework.Interop.Properties)propss.Item("ProjectInformation");
                        return GetPropValue(propset.PropertyByID((int)PropertyIDs.igSumInfoAuthor)); // Project Name
                }

            }
            catch { }
            finally
            {
                // The finally runs on the early returns inside the loop and the switch too, so the
                // wrappers held in these variables are released on every path.
                if (propset != null)
                    Marshal.ReleaseComObject(propset);
                if (propss != null)
                    Marshal.ReleaseComObject(propss);
            }

            return null;
        }

        /// <summary>
        /// Lists the parent assembly's default custom occurrence properties, each tagged with
        /// Category "Occurrence". A value comes from the suboccurrence indexer, then the occurrence
        /// indexer, then the definition's GetItemValue. The first non-blank value wins and each
        /// attempt's exception is swallowed. A null object or one without a parent assembly gives
        /// an empty list.
        /// </summary>
        public static List<PropertyItem> GetOccurrenceProperties(object genericocc)
        {
            var props = new List<PropertyItem>();

            if (genericocc == null)
                return props;

            var asmDoc = GetParentAssemblyFromOcc(genericocc);
            if (asmDoc == null)
                return props;

            // The custom occurrence properties are loaded before Count is read so the loop sees
            // the full definition list.
            asmDoc.AssemblyProperties.LoadCustomOccurrenceProperties();
            int count = asmDoc.AssemblyProperties.DefaultCustomOccurrenceProperties.Count;
            // The collection is 1-based, so indexes run from 1 to count inclusive.
            for (int i = 1; i <= count; i++)
            {
                SolidEdge.Assembly.Interop.AssemblyProperty occProp = asmDoc.AssemblyProperties.DefaultCustomOccurrenceProperties.Item(i);
                PropertyItem prop = new PropertyItem();
                prop.Name = occProp.Name;
                prop.Category = "Occurrence";
                if (String.IsNullOrWhiteSpace(prop.Value))
                {
                    try
                    {
                        if (IsSubOccurrence(genericocc))
                            prop.Value = ((SolidEdge.Assembly.Interop.SubOccurrence)genericocc)[occProp.Name];
                    }
                    catch { }
                }
                if (String.IsNullOrWhiteSpace(prop.Value))
                {
                    try
                    {
                        if (IsOccurrence(genericocc))
                            prop.Value = ((SolidEdge.Assembly.Interop.Occurrence)genericocc)[occProp.Name];
                    }
                    catch { }
                }
                if (String.IsNullOrWhiteSpace(prop.Value))
                {
                    try
                    {
                        // The last fallback reads the definition, not this occurrence, and a
                        // property that stays blank is still added with its name.
                        prop.Value = Convert.ToString(occProp.GetItemValue(occProp.Name));
                    }
                    catch { }
                }
                props.Add(prop);
            }
            return props;
        }

        /// <summary>
        /// Maps the property's variant type code: VT_LPWSTR to text, VT_I4 and VT_R8 to numeric,
        /// VT_BOOL to boolean, VT_FILETIME to date. Any other code, or an exception reading it,
        /// falls back to text. A VT_R8 property, for example, is numeric, so GetProperties formats
        /// it with invariant culture.
        /// </summary>
        public static PropertyItem.EPropertyDataType GetPropertyType(SolidEdge.Framework.Interop.Property prop)
        {
            try
            {
                object type = prop.Type;
                // The unboxing cast throws unless Type returns a boxed int; that exception is
                // caught and the property is treated as text.
                switch ((int)type)
                {
                    case (int)VarEnum.VT_LPWSTR:
                        // Property value is text.
                        return PropertyItem.EPropertyDataType.text;
                    case (int)VarEnum.VT_I4:
                    case (int)VarEnum.VT_R8:
                        // Property value is number.
                        return PropertyItem.EPropertyDataType.numeric;
                    case (int)VarEnum.VT_BOOL:
                        // Property value is a boolean.
                        return PropertyItem.EPropertyDataType.boolean;
                    case (int)VarEnum.VT_FILETIME:
                        // Property value is a date.
                        return PropertyItem.EPropertyDataType.date;
                }
            }
            catch { }
            return PropertyItem.EPropertyDataType.text;
        }

        /// <summary>
        /// Classifies by the runtime type of Value: null or string is text; double, float and int
        /// are numeric; bool is boolean; DateTime is date. Any other type, such as long or decimal,
        /// and any exception fall back to text.
        /// </summary>
        public static PropertyItem.EPropertyDataType GetPropertyType(IJProperty prop)
        {
            try
            {
                if (prop.Value == null)
                    return PropertyItem.EPropertyDataType.text;
                Type type = prop.Value.GetType();
                if (type == typeof(string))
                    return PropertyItem.EPropertyDataType.text;
                if (type == typeof(double))
                    return PropertyItem.EPropertyDataType.numeric;
                if (type == typeof(float))
                    return PropertyItem.EPropertyDataType.numeric;
                if (type == typeof(float))
                    return PropertyItem.EPropertyDataType.numeric;
                if (type == typeof(int))
                    return PropertyItem.EPropertyDataType.numeric;
                if (type == typeof(bool))
                    return PropertyItem.EPropertyDataType.boolean;
                if (type == typeof(DateTime))
                    return PropertyItem.EPropertyDataType.date;
            }
            catch { }
            return PropertyItem.EPropertyDataType.text;
        }
    }
}
