// SolidEdgeActions.cs
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

using GardeFen.Managers;

using SolidEdge.Framework.Interop;
using SolidEdge.FrameworkSupport.Interop;
using SolidEdge.Part.Interop;
using SolidEdge.Assembly.Interop;

using GardeFen.DesignConfigAddin.Models;

namespace GardeFen.DesignConfigAddin
{
    internal partial class SolidEdgeActions
    {
        /// <summary>
        /// Reads a named variable or dimension from the document resolved from refKey. It returns
        /// the value converted from Solid Edge database units to the units set by lUnitDef and
        /// aUnitDef. double.MinValue is the failure sentinel, and the reason goes into outError. On
        /// the exception path outError holds the raw exception message rather than a prefixed one.
        /// </summary>
        public static double GetVariableValue(SolidEdgeUtil.SolidEdgeContext context, string refKey, string varName, out string outError)
        {
            // outError starts empty, so a successful return leaves no message behind.
            outError = "";
            object varObj = null;

            variable seVar = null;
            Dimension seDim = null;
            Variables seVars = null;

            SolidEdgeDocument seDoc = null;

            try
            {
                if (string.IsNullOrEmpty(varName))
                {
                    outError = "GetVariableValue: " + LanguageManager.LNG("actions_missing_var_name", "Missing variable name.");
                    // This returns before any COM object is fetched, so the finally block has
                    // nothing to release on this path.
                    return double.MinValue;
                }

                // Distinguish the Active Document VS RefKey
                seDoc = SolidEdgeUtil.GetDocumentFromBase64Key(context, refKey, "");
                // A null document means the key did not resolve to a document in this context, and
                // the call fails with the unknown-key message.
                if (seDoc == null)
                {
                    outError = "GetVariableValue: " + ActionStrings.Unknown_Refkey;
                    return double.MinValue;
                }

                // The name is captured early so the unknown-variable message at the end can name
                // the document.
                string docName = seDoc.Name;

                seVars = (Variables)seDoc.Variables;
                
                // Translate can throw for a name it cannot resolve. The empty catch turns that
                // into a null varObj, so control reaches the unknown-variable message instead of
                // the generic exception handler.
                try
                {
                    varObj = seVars.Translate(varName);
                }
                catch { }

                if (varObj != null)
                {
                    // Translate may return a Dimension or a variable. The Dimension cast is tried
                    // first, and each branch reads its unit type from a different property:
                    // DimensionType for dimensions, UnitsType for variables.
                    seDim = varObj as Dimension;
                    if (seDim != null)
                    {
                        SolidEdgeUtil.E_UType inputUType = SolidEdgeUtil.GetUTypeFromDimensionUnitType(seDim.DimensionType);
                        double modelValue = seDim.Value;

                        // The stored model value is in database units and is converted to the
                        // caller's units before returning.
                        double output = UOMUtil.Value_Database_To_Unit(modelValue, inputUType, lUnitDef, aUnitDef);

                        return output;
                    }

                    seVar = varObj as variable;
                    if (seVar != null)
                    {
                        SolidEdgeUtil.E_UType inputUType = SolidEdgeUtil.GetUTypeFromVariableUnitType(seVar.UnitsType);
                        double modelValue = seVar.Value;

                        double output = UOMUtil.Value_Database_To_Unit(modelValue, inputUType, lUnitDef, aUnitDef);

                        return output;
                    }
                }

                // Reached when Translate failed or returned null, and also when it returned an
                // object that is neither a Dimension nor a variable.
                outError = "GetVariableValue: " + string.Format(LanguageManager.LNG("actions_unknown_variable", "Unknown variable '{0}' for document '{1}'"), varName, docName);
                return double.MinValue;
            }
            catch (Exception ex)
            {
                // Exceptions from COM calls outside the guarded Translate end up here and return
                // the same sentinel as the validation failures.
                outError = ex.Message;
                return double.MinValue;
            }
            finally
            {
                // The finally block releases the COM wrappers obtained in this method on every
                // exit path, including the early returns inside the try.
                if (seDim != null) Marshal.ReleaseComObject(seDim);
                if (seVar != null) Marshal.ReleaseComObject(seVar);

                if (varObj != null) Marshal.ReleaseComObject(varObj);

                if (seVars != null) Marshal.ReleaseComObject(seVars);
            }
        }

        /// <summary>
        /// Writes a value into a model's variable by one of three routes. Drawings are edited
        /// through their source file. Adjustable-part occurrences whose adjustable list holds the
        /// name get an occurrence-level override. Everything else is written into the model
        /// document. The method returns false with outError set on failure.
        /// </summary>
        public static bool SetVariableValue(ModelOccurrence model, string varName, double varValue, out string outError)
        {
            // The drawing check runs before outError is assigned because SetVariableValueByFile
            // assigns outError itself.
            if (model.isDrawing)
            {
                Application seApp = model.context.seApp;
                string seFile = model.SrcFile;
                // The drawing route uses the context's application object and the model's source
                // file rather than model.sedoc.
                return SetVariableValueByFile(seApp, seFile, varName, varValue, out outError);
            }

            outError = "";
            SolidEdgeDocument modelOrSECTDoc = null;
            
            try
            {
                if (string.IsNullOrEmpty(varName))
                {
                    outError = "SetVariableValue: " + LanguageManager.LNG("actions_missing_var_name", "Missing variable name.");
                    return false;
                }

                Occurrence occ = null;
                
                // The document and the occurrence both come from the ModelOccurrence; only the
                // document is required, and occ may be null for a top-level model.
                modelOrSECTDoc = model.sedoc;
                occ = model.occ;

                // Distinguish the Active Document VS RefKey
                if (modelOrSECTDoc == null)
                {
                    outError = "SetVariableValue: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                if (occ != null) // There is an occurrence
                {
                    // The property is written only when the occurrence is inactive, so an already
                    // active occurrence is left untouched before its adjustable data is read.
                    if (!occ.Activate) occ.Activate = true; // Ensure Occurrence is activated

                    if (occ.IsAdjustablePart)
                    {
                        List<string> varNames = GetAdjustableVarNames(occ);
                        // The name lookup ignores case under the invariant culture, so "Length"
                        // and "LENGTH" both take the adjustable route. A name missing from the
                        // adjustable list falls through to a document-level write.
                        if (varNames.Contains(varName, StringComparer.InvariantCultureIgnoreCase))
                        {
                            return SetAdjustableVarValue(occ, varName, varValue, out outError);
                        }
                    }
                }

                // Reached for occurrences that are not adjustable, for names outside the
                // adjustable list, and when there is no occurrence at all.
                return SetVariableValueByDoc(modelOrSECTDoc, varName, varValue, out outError);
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
        /// Sets a variable or dimension in the given document after converting varValue from caller
        /// units to database units. Dimensions go through a write-and-verify loop that escalates
        /// through a model update and a temporary constraint. Variables are written once and then
        /// checked for read-only or formula-driven state.
        /// </summary>
        public static bool SetVariableValueByDoc(SolidEdgeDocument doc, string varName, double varValue, out string outError)
        {
            outError = "";
            object varObj = null;

            variable seVar = null;
            Dimension seDim = null;
            Variables seVars = null;

            try
            {
                if (string.IsNullOrEmpty(varName))
                {
                    outError = "SetVariableValue: " + LanguageManager.LNG("actions_missing_var_name", "Missing variable name.");
                    return false;
                }

                if (doc == null)
                {
                    outError = "SetVariableValue: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                // The document name is read before the lookup so every failure message below can
                // mention it.
                string docName = doc.Name;


                // find the variable by name
                seVars = (Variables)doc.Variables;
                // No message is set on this path, so a false return can arrive with an empty
                // outError.
                if (seVars == null)
                {
                    return false;
                }

                try
                {
                    varObj = seVars.Translate(varName);
                }
                catch { }

                if (varObj != null)
                {
                    seDim = varObj as Dimension;
                    if (seDim != null)
                    {
                        bool bChanged = false; // To enforce so that once one of the dimension' field is changed, we don't change the other.
                        bool bUpdated = false; // For Solid Edge seDim.UnitSystem Model, UpdateModel is required to reflect the changes of Read-only Dimension' DisplayValue. Therefore, one might not know how it is updated without UpdateModel.

                        var inputUType = SolidEdgeUtil.GetUTypeFromDimensionUnitType(seDim.DimensionType);
                        double modelValue = UOMUtil.Value_Unit_To_Database(varValue, inputUType, lUnitDef, aUnitDef);

                        double currentValue = seDim.Value;

                        // Values equal after rounding to 6 digits count as unchanged. Re-sending
                        // the current value therefore returns true without writing anything or
                        // triggering an update.
                        if (SafeUtil.IsSameRoundedValue(currentValue, modelValue, 6))
                        {
                            // These two values are close enough, nothing needs changing.
                            return true;
                        }

                        try
                        {
                            // Each pass writes the value and reads it back. On a mismatch, the
                            // first fallback is one UpdateModel call. The second turns on
                            // Constraint, only if it was off, and refreshes the status. A mismatch
                            // after both have been used breaks out, so there are at most three
                            // writes, or two when Constraint was already on.
                            while (true)
                            {
                                // Writing and then reading back is how success is judged, since
                                // the dimension may keep a different value than the one assigned.
                                seDim.Value = modelValue;

                                double nowValue = seDim.Value;

                                if (SafeUtil.IsSameRoundedValue(nowValue, modelValue, 6))
                                {
                                    return true;
                                }
                                else if (!bUpdated)
                                {
                                    string updateError;
                                    // The update's error text is discarded; only the read-back on
                                    // the next pass decides the outcome.
                                    UpdateModel(doc, out updateError);
                                    bUpdated = true; // once this step invoked, don't go back again.
                                }
                                else if (!seDim.Constraint && !bChanged)
                                {
                                    bChanged = true;
                                    // Setting Constraint and calling UpdateStatus gives the next
                                    // pass a chance for the written value to stick on a dimension
                                    // that was not a constraint.
                                    seDim.Constraint = true;
                                    seDim.UpdateStatus();
                                }
                                else
                                {
                                    break;
                                }
                            }

                            // After the loop gives up, the message separates a read-only dimension
                            // from one that refused the value.
                            if (seDim.IsReadOnly)
                            {
                                outError = string.Format("SetVariableValue: Dimension '{0}' is readonly for document '{1}'", varName, docName);
                            }
                            else
                            {
                                // The database value is formatted through the document's units of
                                // measure, so the error shows the value as the user would see it.
                                string str_uomValue = (string)doc.UnitsOfMeasure.FormatUnit(seDim.UnitsType, modelValue);
                                outError = string.Format("SetVariableValue: Dimension '{0}' has error condition for value '{1}' in document '{2}'", varName, str_uomValue, docName);
                            }

                            return false;
                        }
                        catch (Exception excp) { throw excp; }
                        finally
                        {
                            // Constraint is restored only when this method turned it on, so a
                            // dimension that was already a constraint keeps its setting. This runs
                            // on every exit from the inner try, including the successful return.
                            if (bChanged)
                            {
                                seDim.Constraint = false;
                            }
                        }
                    }

                    // Reached only when varObj is not a Dimension.
                    seVar = varObj as variable;
                    if (seVar != null)
                    {
                        SolidEdgeUtil.E_UType inputUType = SolidEdgeUtil.GetUTypeFromVariableUnitType(seVar.UnitsType);
                        double modelValue = UOMUtil.Value_Unit_To_Database(varValue, inputUType, lUnitDef, aUnitDef);

                        // The value is assigned before the read-only and formula checks, so those
                        // checks report on the variable as it stands after the write.
                        seVar.Value = modelValue;

                        if (seVar.IsReadOnly)
                        {
                            outError = "SetVariableValue: " + string.Format(LanguageManager.LNG("actions_readonly_var", "Variable '{0}' is readonly for document '{1}'"), varName, docName);
                            return false;
                        }

                        // A variable with a non-empty formula is computed from other values. It is
                        // reported as not driving, and the call returns false.
                        if (!string.IsNullOrEmpty(seVar.Formula))
                        {
                            outError = "SetVariableValue: " + string.Format(LanguageManager.LNG("actions_notdriving_var", "Variable '{0}' is not driving for document '{1}'"), varName, docName);
                            return false;
                        }

                        return true;
                    }
                }

                // Also reached when Translate resolved to an object that is neither a Dimension
                // nor a variable.
                outError = "SetVariableValue: " + string.Format(LanguageManager.LNG("actions_unknown_var", "Unknown variable '{0}' for document '{1}'"), varName, docName);
                return false;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                if (seDim != null) Marshal.ReleaseComObject(seDim);
                if (seVar != null) Marshal.ReleaseComObject(seVar);

                if (varObj != null) Marshal.ReleaseComObject(varObj);

                if (seVars != null) Marshal.ReleaseComObject(seVars);
            }
        }

        /// <summary>
        /// Sets a variable in a file that may not be open yet. The file is fetched, loaded visibly
        /// if missing, and edited through SetVariableValueByDoc. If this call opened it, the
        /// document that was active before is switched back to afterwards.
        /// </summary>
        public static bool SetVariableValueByFile(Application seApp, string seFile, string varName, double varValue, out string outError)
        {
            bool isNewOpened = false;
            bool success = false;

            SolidEdgeDocument seDocOld = null;
            SolidEdgeDocument seDocEdit = null;

            try
            {
                // try to use seDoc from ActiveDocument
                seDocOld = (SolidEdgeDocument)seApp.ActiveDocument;
                // isNewOpened tells the finally block whether opening the file changed the active
                // document, which then has to be restored.
                seDocEdit = SolidEdgeUtil.GetDocumentFromFile(seApp, seFile, SolidEdgeUtil.OpenModeEnum.LoadVisibleIfMissing, out isNewOpened);

                if (seDocEdit == null)
                {
                    outError = "SetVariableValue: Cannot load file: " + seFile;
                    return false;
                }

                if (!isNewOpened)
                {
                    success = SetVariableValueByDoc(seDocEdit, varName, varValue, out outError);
                }
                else
                {
                    success = SetVariableValueByDoc(seDocEdit, varName, varValue, out outError);
                }

                return success;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                // Switching back happens only when the file was newly opened, so the user's view
                // stays put when the file was already open. The newly opened document is not
                // closed here.
                if (seDocOld != null && isNewOpened)
                {
                    SwitchToDoc(seDocOld);
                }

                if (seDocEdit != null) Marshal.ReleaseComObject(seDocEdit);
            }
        }

        /// <summary>
        /// Returns the display names of an occurrence's adjustable dimensions and variables. The
        /// list is empty when the occurrence is not adjustable or its document exposes none. The
        /// part document's adjustable definition is tried first, and the sheet-metal one is used
        /// only if the part gave no entries.
        /// </summary>
        public static List<string> GetAdjustableVarNames(Occurrence occ)
        {
            List<string> varNames = new List<string>();

            if (occ.IsAdjustablePart)
            {
                AdjustablePart patternHole = occ.GetAdjustablePart();

                int adjCount = 0;
                // GetAdjustables takes the arrays by ref and fills them, so zero-length
                // placeholders are enough to start.
                Array adjVars = Array.CreateInstance(typeof(object), 0);
                Array adjRels = Array.CreateInstance(typeof(object), 0);

                if (adjCount == 0)
                {
                    // The cast yields null for a document that is not a part, which skips this
                    // lookup and leaves adjCount at zero for the sheet-metal attempt.
                    PartDocument partOcc = occ.OccurrenceDocument as SolidEdge.Part.Interop.PartDocument;
                    if (partOcc != null)
                    {
                        partOcc.AdjustableDefinition.GetAdjustables(out adjCount, ref adjVars, ref adjRels);
                    }
                }

                if (adjCount == 0)
                {
                    // Tried only when the part lookup produced nothing; for a part document this
                    // cast is null and the list stays empty.
                    SheetMetalDocument partOcc = occ.OccurrenceDocument as SolidEdge.Part.Interop.SheetMetalDocument;
                    if (partOcc != null)
                    {
                        partOcc.AdjustableDefinition.GetAdjustables(out adjCount, ref adjVars, ref adjRels);
                    }
                }

                // Entries that are neither Dimension nor variable are skipped, so the list can be
                // shorter than adjCount.
                for (int i = 0; i < adjCount; i++)
                {
                    object currentVar = adjVars.GetValue(i);

                    Dimension dimVar = currentVar as Dimension;
                    if (dimVar != null)
                    {
                        string varName = dimVar.DisplayName;
                        varNames.Add(varName);
                    }
                    else
                    {
                        variable vVar = currentVar as variable;
                        if (vVar != null)
                        {
                            string varName = vVar.DisplayName;
                            varNames.Add(varName);
                        }
                    }
                }
            }

            return varNames;
        }

        /// <summary>
        /// Overrides one adjustable dimension on an occurrence by name, writing the database-unit
        /// value through the occurrence's AdjustablePart. Only part documents are accepted and only
        /// Dimension entries are matched, so sheet-metal occurrences and adjustable variables fail
        /// with an error message.
        /// </summary>
        public static bool SetAdjustableVarValue(Occurrence occ, string varName, double varValue, out string outError)
        {
            outError = "";
            object varObj = null;

            variable seVar = null;
            Dimension seDim = null;
            Variables seVars = null;

            try
            {
                if (string.IsNullOrEmpty(varName))
                {
                    outError = "SetAdjustableVarValue: " + LanguageManager.LNG("actions_missing_var_name", "Missing variable name.");
                    return false;
                }

                if (occ == null)
                {
                    outError = "SetAdjustableVarValue: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                if (!occ.IsAdjustablePart)
                {
                    outError = "SetAdjustableVarValue: Not an adjustable part";
                    return false;
                }

                string occName = occ.Name;

                // SetAdjustables is called on this AdjustablePart, not on the part document's
                // adjustable definition that supplies the list below.
                AdjustablePart patternHole = occ.GetAdjustablePart();

                PartDocument partOcc = occ.OccurrenceDocument as SolidEdge.Part.Interop.PartDocument;
                if (partOcc == null)
                {
                    outError = "SetAdjustableVarValue: Only part documents are supported";
                    return false;
                }

                int adjCount;
                Array adjVars = Array.CreateInstance(typeof(object), 0);
                Array adjRels = Array.CreateInstance(typeof(object), 0);

                partOcc.AdjustableDefinition.GetAdjustables(out adjCount, ref adjVars, ref adjRels);

                // With no adjustables nothing can match, and the method returns false with an
                // empty outError.
                if (adjCount == 0) return false;

                int foundIndex = -1;
                SolidEdgeUtil.E_UType seUType;
                // Entries are compared with SafeUtil.IsSameString on DisplayName. The loop breaks
                // with seDim still holding the match, and the unit conversion after the loop
                // relies on that.
                for (int i = 0; i < adjCount; i++)
                {
                    object currentVar = adjVars.GetValue(i);

                    seDim = currentVar as Dimension;
                    if (seDim != null)
                    {
                        if (SafeUtil.IsSameString(seDim.DisplayName, varName))
                        {
                            foundIndex = i;
                            break;
                        }
                    }
                }

                // When nothing matched, seDim holds the last Dimension examined, or null, so this
                // check has to run before seDim is used.
                if (foundIndex < 0)
                {
                    outError = "SetAdjustableVarValue: Adjustable variable not found: " + varName;
                    return false;
                }

                seUType = SolidEdgeUtil.GetUTypeFromDimensionUnitType(seDim.DimensionType);
                double modelValue = UOMUtil.Value_Unit_To_Database(varValue, seUType, lUnitDef, aUnitDef);

                // SetAdjustables takes parallel one-element arrays with a count of 1. Slot 0 of
                // adjVars1 holds the matched adjustable, and slot 0 of adjRels1 holds its new
                // database value.
                Array adjVars1 = Array.CreateInstance(typeof(object), 1);
                Array adjRels1 = Array.CreateInstance(typeof(object), 1);

                // The matched entry is copied from the full adjustables array by its index, so
                // only that one adjustable is passed on.
                adjVars1.SetValue(adjVars.GetValue(foundIndex), 0);
                adjRels1.SetValue(modelValue, 0);

                patternHole.SetAdjustables(1, ref adjVars1, ref adjRels1);
                
                return true;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                if (seDim != null) Marshal.ReleaseComObject(seDim);
                if (seVar != null) Marshal.ReleaseComObject(seVar);

                if (varObj != null) Marshal.ReleaseComObject(varObj);

                if (seVars != null) Marshal.ReleaseComObject(seVars);
            }
        }

        /// <summary>
        /// Suppresses or restores an assembly occurrence by toggling its visibility: toSuppress
        /// true hides it and false shows it. It fails with outError when the key and name resolve
        /// to something other than an occurrence.
        /// </summary>
        public static bool PatternItemSuppress(SolidEdgeUtil.SolidEdgeContext context, string refKey, string refName, bool toSuppress, out string outError)
        {
            outError = "";
            object Obj4Pattern = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, refName);
            if (!SolidEdgeUtil.IsOccurrence(Obj4Pattern))
            {
                outError = "PatternItemSuppress: " + LanguageManager.LNG("actions_cant_suppress_occ", "Cannot suppress for non-occurrence elements.");
                return false;
            }

            Occurrence occ = SolidEdgeUtil.AsOccurrence(Obj4Pattern);
            occ.Visible = !toSuppress;
            return true;
        }

        /// <summary>
        /// Suppresses or unsuppresses one feature by name in the document behind refKey and
        /// refName, which may be the main document or an occurrence's document. It returns true
        /// once a feature matches and is set. It returns false with outError when the name is
        /// empty, the key is unknown or the document has no features, and false with an empty
        /// outError when nothing matches.
        /// </summary>
        public static bool FeatureSuppress(SolidEdgeUtil.SolidEdgeContext context, string refKey, string refName, string featureName, bool toSuppress, out string outError)
        {
            bool success = false;
            outError = "";

            SolidEdgeDocument seDoc = null;

            try
            {
                if (string.IsNullOrEmpty(featureName))
                {
                    outError = "FeatureSuppress: " + LanguageManager.LNG("actions_missing_feat_name", "Missing feature name.");
                    return false;
                }

                object Obj4Features = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, refName);
                if (Obj4Features == null)
                {
                    outError = "FeatureSuppress: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                Occurrence occ = Obj4Features as Occurrence;
                if (occ != null)
                {
                    if (occ != null)
                    {
                        // For an occurrence, the features are read from the document the
                        // occurrence points to rather than from the assembly.
                        seDoc = (SolidEdgeDocument)occ.OccurrenceDocument;
                    }
                }
                else
                {
                    SolidEdgeDocument mainDoc = Obj4Features as SolidEdgeDocument;
                    if (mainDoc != null)
                    {
                        seDoc = mainDoc;
                    }
                }

                if (seDoc == null)
                {
                    outError = "FeatureSuppress: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                // get features
                List<object> features = SolidEdgeUtil.GetFeaturesObjs(seDoc);

                // A null list and an empty list are treated alike and reported as having no
                // features.
                if ((features == null) || (features.Count == 0))
                {
                    outError = "FeatureSuppress: " + LanguageManager.LNG("actions_no_feat", "No Features");
                    return false;
                }

                // only one should be found !!!
                int findOK = 0;

                // Features are tried in order, and the loop stops at the first one
                // SuppressUnsuppressFeature accepts. When several features share a name, only the
                // first is changed. An exception from one feature is swallowed and counts as no
                // match.
                foreach (object featObject in features)
                {
                    bool f_ok = false;
                    try
                    {
                        f_ok = SuppressUnsuppressFeature(featObject, featureName, toSuppress);
                    }
                    catch { }
                    if (f_ok)
                    {
                        findOK++;
                        break;
                    }
                }

                success = (findOK > 0);
            }
            catch (Exception ex)
            {
                outError = ex.Message;
            }
            finally
            {
            }

            return success;
        }

        // use reflection to access 'Suppress' field of features
        private static bool SuppressUnsuppressFeature(object featObject, string name, bool suppress)
        {
            // Reads SystemName, Name and DisplayName through late-bound property access, since the
            // feature list holds objects of various types. It sets Suppress when name equals any
            // of them by exact, case-sensitive comparison. For example, with SystemName "A1", Name
            // "B1" and DisplayName "C1", a name of "B1" matches and "b1" does not.
            bool success = false;

            if (featObject == null) return false;

            Type t = featObject.GetType();
            try
            {
                // use reflection

                string desName0 = "";
                string desName1 = "";
                string desName2 = "";
                try
                {
                    desName0 = (string)t.InvokeMember("SystemName", System.Reflection.BindingFlags.GetProperty, null, featObject, null);
                }
                catch { }
                try
                {
                    desName1 = (string)t.InvokeMember("Name", System.Reflection.BindingFlags.GetProperty, null, featObject, null);
                }
                catch { }
                try
                {
                    desName2 = (string)t.InvokeMember("DisplayName", System.Reflection.BindingFlags.GetProperty, null, featObject, null);
                }
                catch { }

                // Suppress is read before the name check, so an object without a readable Suppress
                // property lands in the outer catch and returns false even if its name matches.
                bool curSuppress = (bool)t.InvokeMember("Suppress", System.Reflection.BindingFlags.GetProperty, null, featObject, null);

                // An object with no SystemName is never changed, even when its Name or DisplayName
                // matches.
                if (string.IsNullOrWhiteSpace(desName0)) return false;

                if ((name == desName0) || (name == desName1) || (name == desName2))
                {
                    t.InvokeMember("Suppress", System.Reflection.BindingFlags.SetProperty, null, featObject, new object[] { suppress });

                    success = true;
                }
            }
            catch (Exception)
            {

            }

            return success;
        }

        /// <summary>
        /// Resolves the occurrence behind refKey and passes its document to ReplacePartCopy,
        /// together with options.OldPartCopyRef and renameFile. Only the RenameIntoPartCopy option
        /// is accepted. Without it, or with an empty file name or an unknown key, the method
        /// returns false with an error.
        /// </summary>
        public static bool RenameModel(SolidEdgeUtil.SolidEdgeContext context, string refKey, string renameFile, RenameModelOptions options, out string outError)
        {
            outError = "";
            Occurrence profileOccurrence = null;
            SubOccurrence masterSubOccurrence = null;

            try
            {
                bool isActiveDoc = refKey == "$MAINASMKEY$";

                if (!options.RenameIntoPartCopy)
                {
                    outError = "RenameModel: RenameIntoPartCopy is the only available option yet.";
                    return false;
                }

                if (string.IsNullOrEmpty(renameFile))
                {
                    outError = "RenameModel: Missing rename file.";
                    return false;
                }

                profileOccurrence = SolidEdgeUtil.GetOccurrenceFromBase64Key(context, refKey);

                if (profileOccurrence == null)
                {
                    outError = "RenameModel: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                SolidEdgeDocument doc = (SolidEdgeDocument)profileOccurrence.OccurrenceDocument;

                // Both the result and outError come straight from ReplacePartCopy.
                return ReplacePartCopy(doc, options.OldPartCopyRef, renameFile, true, out outError);
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                if (masterSubOccurrence != null) Marshal.ReleaseComObject(masterSubOccurrence);
            }
        }
    }
}
