/*
 * Wraps Solid Edge automation calls for the design configuration add-in: it converts values
 * between typed unit strings, database values and the display units held in the shared static
 * lUnitDef and aUnitDef, starts commands, and reads or writes document and occurrence properties.
 * Property names are first split by SplitPropClass into a property-set class and a name. An empty
 * class falls back to the Custom set, and an "occ" or "Occurrence/" class is sent to occurrence
 * helpers instead of the document's property sets. Reads report failure by returning null and
 * writes by returning false, with the reason in outError. GetPropertyValue and
 * SetPropertyValueByDoc release the COM property objects they fetched in a finally block.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.VisualBasic.Utility;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.Constants;
using SolidEdge.PropAuto.Interop;
using PropertySets = SolidEdge.Framework.Interop.PropertySets;
using GardeFen.Managers;
using GardeFen.BaseAddIn;

namespace GardeFen.DesignConfigAddin
{
    internal partial class SolidEdgeActions
    {
        public static void ResetState()
        {

        }

        /// <summary>
        /// Turns a user-entered string, such as a length with units, into a number in the
        /// configured display unit. UOM.ParseUnit first yields the database value, which is then
        /// rescaled with lUnitDef or aUnitDef according to uType. An empty or null string yields 0
        /// without calling Solid Edge.
        /// </summary>
        public static double ParseUnit(UnitsOfMeasure UOM, string value, SolidEdgeUtil.E_UType uType)
        {
            // This check sits outside the try, so its own message reaches the caller instead of
            // the generic parse error below.
            if (uType == SolidEdgeUtil.E_UType.Unknown) throw new ArgumentException($"ParseValue: "+LanguageManager.LNG("actions_no_uom", "No UOM defined"));

            if (string.IsNullOrEmpty(value))
                return 0;

            try
            {
                object result = UOM.ParseUnit(SolidEdgeUtil.GetSolidEdgeUnitType(uType), value);
                // A null result is turned into an exception so that it lands in the catch and
                // surfaces as the same invalid-input message as a parse failure.
                if (result == null) throw new ArgumentException();
                double dResult = (double)result;
                return UOMUtil.Value_Database_To_Unit(dResult, uType, lUnitDef, aUnitDef);
            }
            catch (Exception)
            {
                // Every failure inside the try, including the cast to double and the unit
                // conversion, is rethrown as an ArgumentException naming the input and the unit
                // type; the original exception is not attached.
                throw new ArgumentException(string.Format(LanguageManager.LNG("actions_parseUom_cant_eval", "Value '{0}' is not a valid input for '{1}'"), value, uType.ToString()));
            }
        }

        /// <summary>
        /// The four converters below apply only the shared length definition lUnitDef or angle
        /// definition aUnitDef, so their results follow whatever those fields hold at call time.
        /// </summary>
        public static double Length_Db_To_Unit(double value)
        {
            return UOMUtil.Length_Database_To_Unit(value, lUnitDef);
        }

        public static double Length_Unit_To_Db(double value)
        {
            return UOMUtil.Length_Unit_To_Database(value, lUnitDef);
        }

        public static double Angle_Db_To_Unit(double value)
        {
            return UOMUtil.Angle_Database_To_Unit(value, aUnitDef);
        }

        public static double Angle_Unit_To_Db(double value)
        {
            return UOMUtil.Angle_Unit_To_Database(value, aUnitDef);
        }

        /// <summary>
        /// A null document is passed on as a null application, which the overload below ignores.
        /// </summary>
        public static void StartCommand(AssemblyDocument asmDoc, int commandID)
        {
            SolidEdgeActions.StartCommand(asmDoc?.Application, commandID);
        }

        /// <summary>
        /// The int is cast to SolidEdgeCommandConstants without checking that it is a defined
        /// member.
        /// </summary>
        public static void StartCommand(Application seApp, int commandID)
        {
            if (seApp == null)
                return;
            seApp.StartCommand((SolidEdgeCommandConstants)commandID);
            seApp.DoIdle(); // Some commands wait here (idle) to process data, without doing that, the commands will freeze
        }

        /// <summary>
        /// Reads one property as a string for the document or occurrence identified by refKey.
        /// Well-known SummaryInformation, DocumentSummaryInformation, ExtendedSummaryInformation,
        /// ProjectInformation and MechanicalModeling names are read by property ID, and anything
        /// else is read by name from the chosen set. On failure it returns null and puts the reason
        /// in outError.
        /// </summary>
        public static string GetPropertyValue(SolidEdgeUtil.SolidEdgeContext context, string refKey, string propName, out string outError)
        {
            outError = "";

            SolidEdgeDocument seDoc = null;
            PropertySets propSets = null;
            SolidEdge.Framework.Interop.Properties propSet = null;
            Property prop = null;
            try
            {
                if (string.IsNullOrEmpty(propName))
                {
                    outError = $"GetPropertyValue: "+LanguageManager.LNG("actions_missing_prop_name", "Missing property name.");
                    return null;
                }

                string propClass = string.Empty;
                SplitPropClass(propName, ref propClass, ref propName);

                // A class beginning with "occ" in any case, for example "Occurrence", reads from
                // the occurrence or sub-occurrence resolved from refKey rather than from a
                // document, and outError stays empty on this path.
                if(propClass.StartsWith("occ", StringComparison.OrdinalIgnoreCase))
                {
                    object occOrSub = SolidEdgeUtil.GetOccOrSuboccFromBase64Key(context, refKey);
                    return SolidEdgeUtil.GetOccurrenceProperty(occOrSub, propName);
                }                

                // Get document from Key
                seDoc = (SolidEdgeDocument)SolidEdgeUtil.GetDocumentFromBase64Key(context, refKey, "");

                if (seDoc == null)
                {
                    outError = "GetPropertyValue: " + ActionStrings.Unknown_Refkey;
                    return null;
                }

                string docName = seDoc.Name;

                propSets = (PropertySets)seDoc.Properties;
                // No class means a custom property, so a bare name with no class is looked up in
                // the Custom set.
                if (string.IsNullOrEmpty(propClass)) propClass = "Custom";
                propSet = (SolidEdge.Framework.Interop.Properties)propSets.Item(propClass);
                if (propSet == null)
                {
                    outError = $"GetPropertyValue: "+string.Format(LanguageManager.LNG("actions_unknown_propset", "Unknown propset '{0}' for document '{1}'"), propClass, docName);
                    return null;
                }

                // Only the class is compared case-insensitively. The names in the inner switches
                // must match exactly, so "author" falls through to the by-name lookup below.
                switch (propClass.ToLowerInvariant())
                {
                    case "summaryinformation":
                        switch (propName)
                        {
                            case "Author"  : return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoAuthor    ));
                            case "Title"   : return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoTitle     ));
                            case "Subject" : return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoSubject   ));
                            case "Comments": return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoComments  ));
                            case "Keywords": return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoKeyWords  ));
                        }
                        break;
                    case "documentsummaryinformation":
                        switch (propName)
                        {
                            case "Category": return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoTitle     ));
                            case "Company" : return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoWordCount ));
                        }
                        break;
                    case "extendedsummaryinformation":
                        switch (propName)
                        {
                            case "Username": return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoLastAuthor));
                            case "Status"  : return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoTemplate  ));
                        }
                        break;
                    case "projectinformation":
                        switch (propName)
                        {
                            // Several spellings map to the same ID here, while the setter accepts
                            // only DocumentNumber, Revision and ProjectName for this set.
                            case "DocumentNumber": 
                            case "DocNumber":
                            case "DocNum":    return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoTitle     ));
                            
                            case "Revision":
                            case "Rev":           return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoSubject   ));
                            case "ProjectName":   return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoAuthor    ));
                        }
                        break;
                    case "mechanicalmodeling":
                        switch (propName)
                        {
                            // Special handling for this property
                            case "Material" :  return SolidEdgeUtil.GetPropValue(propSet.PropertyByID(PropertyIDs.igSumInfoSubject));
                        }
                        break;
                    case "custom":
                        // Really searching for a Custom-Property. Do nothing in this case.
                        break;
                }

                // Default handling
                try
                {
                    // Reached for custom properties and for any name the switch did not return, so
                    // a property stored under that name in any set can still be found.
                    prop = (Property)propSet.Item(propName);
                }
                catch( Exception ) 
                {
                    // the exception type thrown here is differnt
                    // depending on the propery name and its value
                    // In one case no exception is thrown, instead prop will contain Nothing. 
                } 

                // Covers both a lookup that threw and a lookup that returned null.
                if (prop == null)
                {
                    outError = $"GetPropertyValue: "+string.Format(LanguageManager.LNG("actions_unknown_prop", "Unknown property '{0}' for document '{1}'"), propName, docName);
                    return null;
                }

                return SolidEdgeUtil.GetPropValue(prop);

            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return null;
            }
            finally
            {
                // Released in reverse order of acquisition, whether the method returned normally,
                // early or through the catch.
                if (prop    != null) Marshal.ReleaseComObject(prop   );
                if (propSet != null) Marshal.ReleaseComObject(propSet);
                if (propSets!= null) Marshal.ReleaseComObject(propSets);
            }
        }

        /// <summary>
        /// Routes a property write for a model: drawings are written through their source file,
        /// names with an "Occurrence/" prefix go to the occurrence, and everything else goes to the
        /// model's Solid Edge document.
        /// </summary>
        public static bool SetPropertyValue(ModelOccurrence model, string propName, string propValue, out string outError)
        {
            if (model.isDrawing)
            {
                Application seApp = model.context.seApp;
                string filepath = model.SrcFile;

                // Use another algorithm for when the document is a sheet
                return SetPropertyValueByFile(seApp, filepath, propName, propValue, out outError);
            }

            // The prefix test ignores case. After the split only the bare name is passed on, so
            // propClass is discarded.
            if(propName.StartsWith("Occurrence/", StringComparison.InvariantCultureIgnoreCase))
            {
                string propClass = string.Empty;
                SplitPropClass(propName, ref propClass, ref propName);

                return SetOccurrencePropertyValue(model, propName, propValue, out outError);
            }

            outError = "";

            SolidEdgeDocument seDoc = null;
            try
            {
                // The cast sits inside the try, so an object of another type becomes an error
                // message instead of an exception.
                seDoc = (SolidEdgeDocument)model.sedoc;

                if (seDoc == null){
                    outError = $"SetPropertyValue: "+ActionStrings.Unknown_Refkey;
                    return false;
                }
                
                return SolidEdgeActions.SetPropertyValueByDoc(seDoc, propName, propValue, out outError);
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Writes one property on doc, creating it when the chosen set has no property of that
        /// name. It returns false with outError set when the name is empty, doc is null, the set is
        /// unknown, the property is read-only or any COM call throws.
        /// </summary>
        public static bool SetPropertyValueByDoc(SolidEdgeDocument  doc , string  propName, string  propValue, out  string  outError)
        {
            outError = "";

            PropertySets  propSets = null;
            SolidEdge.Framework.Interop.Properties    propSet  = null;
            Property      prop     = null;
            try
            {
                // The name is checked before doc, so an empty name is reported even when doc is
                // also null.
                if (string.IsNullOrEmpty(propName))
                {
                    outError = $"SetPropertyValue: "+LanguageManager.LNG("actions_missing_prop_name", "Missing property name.");
                    return false;
                }

                string propClass = string.Empty;
                SplitPropClass(propName, ref propClass, ref propName);

                if (doc == null)
                {
                    outError = $"SetPropertyValue: "+ActionStrings.Unknown_Refkey;
                    return false;
                }

                string docName = doc.Name;

                propSets = (PropertySets)doc.Properties;
                if (string.IsNullOrEmpty(propClass)) propClass = "Custom";
                propSet = (SolidEdge.Framework.Interop.Properties)propSets.Item(propClass);
                if (propSet == null)
                {
                    outError = $"SetPropertyValue: "+string.Format(LanguageManager.LNG("actions_unknown_propset", "Unknown propset '{0}' for document '{1}'"), propClass, docName);
                    return false;
                }

                switch (propClass.ToLowerInvariant())
                {
                    case "summaryinformation":
                        switch (propName)
                        {
                            case "Author"  : prop = propSet.PropertyByID(PropertyIDs.igSumInfoAuthor    ); break;
                            case "Title"   : prop = propSet.PropertyByID(PropertyIDs.igSumInfoTitle     ); break;
                            case "Subject" : prop = propSet.PropertyByID(PropertyIDs.igSumInfoSubject   ); break;
                            case "Comments": prop = propSet.PropertyByID(PropertyIDs.igSumInfoComments  ); break;
                            case "Keywords": prop = propSet.PropertyByID(PropertyIDs.igSumInfoKeyWords  ); break;
                        }
                        break;
                    case "documentsummaryinformation":
                        switch (propName)
                        {
                            case "Category": prop = propSet.PropertyByID(PropertyIDs.igSumInfoTitle     ); break;
                            // Company is written directly through prop.Value and returns at once.
                            // This skips the by-name lookup and the read-only handling below, so a
                            // read-only failure here reaches the outer catch as a general error.
                            case "Company" : prop = propSet.PropertyByID(PropertyIDs.igSumInfoWordCount ); prop.Value = propValue; return true;
                        }
                        break;
                    case "extendedsummaryinformation":
                        switch (propName)
                        {
                            case "Username": prop = propSet.PropertyByID(PropertyIDs.igSumInfoLastAuthor); break;
                            case "Status"  : prop = propSet.PropertyByID(PropertyIDs.igSumInfoTemplate  ); break;
                        }
                        break;
                    case "projectinformation":
                        switch (propName)
                        {
                            case "DocumentNumber": prop = propSet.PropertyByID(PropertyIDs.igSumInfoTitle     ); break;
                            case "Revision"      : prop = propSet.PropertyByID(PropertyIDs.igSumInfoSubject   ); break;
                            case "ProjectName"   : prop = propSet.PropertyByID(PropertyIDs.igSumInfoAuthor    ); break;
                        }
                        break;
                    case "mechanicalmodeling":
                        switch (propName)
                        {
                            // Special handling for this property
                            case "Material" : prop = propSet.PropertyByID(PropertyIDs.igSumInfoSubject); break;
                        }
                        break;
                    case "custom":
                        // Really searching for a Custom-Property. Don't to nothing in this case.
                        break;
                }

                // Default handling
                try
                {
                    // If this lookup throws, prop keeps whatever the switch above assigned; if it
                    // succeeds, its result replaces that value.
                    prop = (Property)propSet.Item(propName);
                }
                catch(Exception) 
                {
                    // the exception type thrown here is differnt
                    // depending on the propery name and its value
                    // In one case no exception is thrown, instead prop will contain Nothing. 
                }

                if (prop == null)
                {
                    // A missing property is created with the value; for example, a bare name with
                    // no class is added to the Custom set. This path reports success without
                    // reading the value back.
                    propSet.Add(propName, propValue);
                    return true;
                }

                try
                {
                    // A read-only property surfaces here as UnauthorizedAccessException and is
                    // caught separately so the caller gets a specific message; other exceptions
                    // fall through to the outer catch.
                    LateBindingUtil.SetProperty<string>(prop, "Value", propValue);
                }
                catch (UnauthorizedAccessException)
                {
                    outError = $"SetPropertyValue: "+LanguageManager.LNG("actions_readonly_prop", "Property is ReadOnly.");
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
                // Released on every exit path, including the early returns for Company, Add and
                // read-only properties.
                if (prop    != null) Marshal.ReleaseComObject(prop   );
                if (propSet != null) Marshal.ReleaseComObject(propSet);
                if (propSets!= null) Marshal.ReleaseComObject(propSets);
            }
        }

    }
}
