/*
 * Builds and reads lists of a Solid Edge document's variables and dimensions as VariableItem
 * records, and finds the live COM object behind an item. The public GetVariables runs several
 * Variables.Query passes and hands each VariableList to the private GetVariables, which turns
 * every variable or Dimension into an item with a formatted value, driven flag and discrete
 * values. Each pass then adjusts IsDriven and IsSystem, and the merged list is filtered by the
 * selector. GetVariableValue and the GetVarOrDimObject overloads resolve a single name through
 * Variables.Translate, while GetVarObject scans an assembly's full list instead.
 */
#region

using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using SolidEdge.Assembly.Interop;
using SolidEdge.Constant.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.FrameworkSupport.Interop;

#endregion

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        /// <summary>
        /// Returns null for a null document. Otherwise returns user-named variables and dimensions
        /// first, then system-named ones in this order: dimensions, material, physical, simulation,
        /// PMI and plain variables. Only the final pass drops entries whose SystemName is already
        /// listed. The selector then keeps the driven items or the driving items, and any other
        /// selector value returns the whole list.
        /// </summary>
        public static List<VariableItem> GetVariables(SolidEdgeDocument doc, E_VarSelectorType varSelType)
        {
            if (doc == null)
                return null;

            var vars = new List<VariableItem>();

            VariableList vList = null;
            VariableList vList2 = null;

            try
            {
                var docVariables = (SolidEdge.Framework.Interop.Variables)doc.Variables;
                var UOM = doc.UnitsOfMeasure;

                // User-named entries of both kinds keep the driven flag that the converter
                // computed, and IsSystem is left unset.
                vList = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameByUser, VariableVarType.SeVariableVarTypeBoth, false);
                var vars1 = GetVariables(vList, UOM);
                if (vars1 != null && vars1.Count > 0)
                    vars.AddRange(vars1);

                // vList2 is reused for each system pass, and the finally block releases whatever
                // list it holds at the end.
                vList2 = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameBySystem, VariableVarType.SeVariableVarTypeDimension, false);
                var vars2 = GetVariables(vList2, UOM);
                if (vars2 != null && vars2.Count > 0)
                {
                    vars2.ForEach(v => v.IsSystem = true);
                    vars.AddRange(vars2);
                }

                vList2 = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameBySystem, VariableVarType.SeVariableVarMaterialProperties, false);
                var vars3 = GetVariables(vList2, UOM);
                if (vars3 != null && vars3.Count > 0)
                {
                    // Material, physical and simulation values are always reported as driven
                    // system values, whatever their formula or read-only state.
                    vars3.ForEach(v => { v.IsDriven = true; v.IsSystem = true; });
                    vars.AddRange(vars3);
                }

                vList2 = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameBySystem, VariableVarType.SeVariableVarPhysicalProperties, false);
                var vars4 = GetVariables(vList2, UOM);
                if (vars4 != null && vars4.Count > 0)
                {
                    vars4.ForEach(v => { v.IsDriven = true; v.IsSystem = true; });
                    // Physical properties whose display name is in _varsToSkip are left out of the
                    // result, although they were still converted.
                    vars.AddRange(vars4.Where(x => !_varsToSkip.Contains(x.Name)));
                }

                vList2 = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameBySystem, VariableVarType.SeVariableVarSimulationVariable, false);
                var vars5 = GetVariables(vList2, UOM);
                if (vars5 != null && vars5.Count > 0)
                {
                    vars5.ForEach(v => { v.IsDriven = true; v.IsSystem = true; });
                    vars.AddRange(vars5);
                }

                vList2 = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameBySystem, VariableVarType.SeVariableVarTypePMIDimension, false);
                var vars6 = GetVariables(vList2, UOM);
                if (vars6 != null && vars6.Count > 0)
                {
                    // In the PMI pass, entries that are not dimensions are forced to driven system
                    // values. PMI dimensions keep the status-based IsDriven from the converter,
                    // and IsSystem is not set for them.
                    vars6.ForEach(v => { if (!v.IsDimension) { v.IsDriven = true; v.IsSystem = true; } });
                    vars.AddRange(vars6);
                }

                vList2 = (VariableList)docVariables.Query("*", VariableNameBy.seVariableNameBySystem, VariableVarType.SeVariableVarTypeVariable, false);
                var vars7 = GetVariables(vList2, UOM);
                if (vars7 != null && vars7.Count > 0)
                {
                    // A suppressed system variable is forced to driving (IsDriven false), so
                    // DrivingOnly includes it even if it has a formula.
                    vars7.ForEach(v => { if (v.IsSuppress) v.IsDriven = false; v.IsSystem = true; });
                    // Names are collected before the AddRange call, so the final pass is
                    // deduplicated only against earlier passes and not against itself.
                    var varNames = vars.Select(var => var.SystemName).ToList();
                    vars.AddRange(vars7.Where(@var => !varNames.Contains(@var.SystemName)).Where(x => !_varsToSkip.Contains(x.Name)));
                }


                if (vars != null)
                {
                    switch (varSelType)
                    {
                        case E_VarSelectorType.DrivenOnly:
                            vars = vars.Where(x => x.IsDriven).ToList();
                            break;
                        case E_VarSelectorType.DrivingOnly:
                            vars = vars.Where(x => !x.IsDriven).ToList();
                            break;
                    }
                }
            }
            finally
            {
                if (vList != null)
                    Marshal.ReleaseComObject(vList);
                if (vList2 != null)
                    Marshal.ReleaseComObject(vList2);
            }

            return vars;
        }

        /// <summary>
        /// Converts one VariableList into items, taking only elements that cast to variable or
        /// Dimension and skipping any others silently. Returns null for a null list and an empty
        /// list when nothing matches.
        /// </summary>
        private static List<VariableItem> GetVariables(VariableList vList, UnitsOfMeasure UOM)
        {
            if (vList == null)
                return null;

            var vars = new List<VariableItem>();

            foreach (var x in vList)
            {
                VariableItem var = null;

                variable seVariable;
                seVariable = x as variable;
                if (seVariable != null)
                {
                    // A variable counts as driven when it has a formula or is read-only. Otherwise
                    // it is treated as a driving input.
                    var isDriven = !string.IsNullOrEmpty(seVariable.Formula) || seVariable.IsReadOnly;
                    var = new VariableItem
                    {
                        IsDimension = false,
                        IsDriven = isDriven,
                        IsSuppress = seVariable.IsSuppressVariable,
                        Name = seVariable.DisplayName,
                        SystemName = seVariable.SystemName,
                        UValue = seVariable.Value,
                        UType = GetUTypeFromVariableUnitType(seVariable.UnitsType),
                        Formula = seVariable.Formula,
                        Description = seVariable.GetComment()
                    };

                    // If formatting fails or the value is NaN, Value keeps its default while
                    // UValue still holds the raw number.
                    try
                    {
                        if (!double.IsNaN(var.UValue))
                            var.Value = (string)UOM.FormatUnit(seVariable.UnitsType, var.UValue, Type.Missing);
                    }
                    catch (Exception)
                    {
                    }

                    try
                    {
                        // An empty double array is passed as the out argument. A missing or empty
                        // result leaves DiscreteValues and Formula unchanged.
                        Array discreteValuesArray = System.Array.CreateInstance(typeof(double), 0);
                        seVariable.GetValueDiscreteValues(out discreteValuesArray);

                        if (discreteValuesArray != null && discreteValuesArray.Length > 0)
                        {
                            List<double> discreteValues = new List<double>();
                            List<string> discreteExpressions = new List<string>();

                            for (int i = 0; i < discreteValuesArray.Length; i++)
                            {
                                // Raw values are kept unchanged in DiscreteValues. Only the text
                                // expression is converted: a Length of 0.025 becomes "25 mm", and
                                // an Angle of 0.785398 becomes 45.00 after rounding, giving "45
                                // deg". Convert.ToString uses the current culture for the decimal
                                // separator.
                                double discreteVal = Convert.ToDouble(discreteValuesArray.GetValue(i));
                                switch (var.UType)
                                {
                                    case E_UType.Length:
                                        discreteExpressions.Add(Convert.ToString(discreteVal * 1000) + " mm");
                                        break;
                                    case E_UType.Angle:
                                        discreteExpressions.Add(Convert.ToString(Math.Round(discreteVal * 180 / Math.PI, 2)) + " deg");
                                        break;
                                }
                                discreteValues.Add(discreteVal);
                            }
                            var.DiscreteValues = discreteValues.ToArray();

                            // When there is no formula, the discrete set becomes the formula text,
                            // e.g. "{25 mm;50 mm}". Units other than Length and Angle add no
                            // expression, so such a set can yield "{}".
                            if (string.IsNullOrEmpty(var.Formula))
                            {
                                var.Formula = "{" + string.Join(";", discreteExpressions) + "}";
                            }
                        }
                    }
                    catch { }
                }
                else
                {
                    var seDimension = x as Dimension;
                    if (seDimension != null)
                    {
                        // The formula sets the default, but a known status overrides it. Driven
                        // and non-drivable PMI dimensions are driven, and driving dimensions are
                        // not, even if they have a formula.
                        var isDriven = !string.IsNullOrEmpty(seDimension.Formula);

                        switch (seDimension.StatusOfDimension)
                        {
                            case DimStatusConstants.seDimStatusDriven:
                                isDriven = true;
                                break;
                            case DimStatusConstants.seDimStatusDriving:
                                isDriven = false;
                                break;
                            case DimStatusConstants.seNonDrivablePMI:
                                isDriven = true;
                                break;
                        }

                        var uval = seDimension.Value;

                        string val;
                        var uType = GetUTypeFromDimensionUnitType(seDimension.DimensionType);
                        // Unknown unit types fall back to the raw number's ToString. Otherwise the
                        // unit is mapped back to a Solid Edge unit type for FormatUnit. This call
                        // is not wrapped in a try, so an exception here propagates out of the
                        // whole listing.
                        if (uType == E_UType.Unknown)
                        {
                            val = uval.ToString();
                        }
                        else
                        {
                            val = (string)UOM.FormatUnit(GetSolidEdgeUnitType(uType), uval, Type.Missing);
                        }

                        var = new VariableItem
                        {
                            IsDimension = true,
                            Name = seDimension.DisplayName,
                            SystemName = seDimension.SystemName,
                            UType = uType,
                            UValue = uval,
                            Value = val,
                            IsDriven = isDriven,
                            Formula = seDimension.Formula,
                            Description = seDimension.GetComment()
                        };

                        // Reads discrete values the same way as the variable branch, with the same
                        // unit conversion and formula fallback.
                        try
                        {
                            Array discreteValuesArray = System.Array.CreateInstance(typeof(double), 0);
                            seDimension.GetValueDiscreteValues(out discreteValuesArray);

                            if (discreteValuesArray != null && discreteValuesArray.Length > 0)
                            {
                                List<double> discreteValues = new List<double>();
                                List<string> discreteExpressions = new List<string>();

                                for (int i = 0; i < discreteValuesArray.Length; i++)
                                {
                                    double discreteVal = Convert.ToDouble(discreteValuesArray.GetValue(i));
                                    switch (var.UType)
                                    {
                                        case E_UType.Length:
                                            discreteExpressions.Add(Convert.ToString(discreteVal * 1000) + " mm");
                                            break;
                                        case E_UType.Angle:
                                            discreteExpressions.Add(Convert.ToString(Math.Round(discreteVal * 180 / Math.PI, 2)) + " deg");
                                            break;
                                    }
                                    discreteValues.Add(discreteVal);
                                }
                                var.DiscreteValues = discreteValues.ToArray();

                                if (string.IsNullOrEmpty(var.Formula))
                                {
                                    var.Formula = "{" + string.Join(";", discreteExpressions) + "}";
                                }
                            }
                        }
                        catch { }
                    }
                }

                if (var != null)
                    vars.Add(var);
            }

            return vars;
        }


        /// <summary>
        /// Returns the value of one variable or dimension as UnitsOfMeasure formats it, found by
        /// Translate on the given name. A null document, an unresolved name, an unsupported object
        /// type or any exception gives null rather than an error.
        /// </summary>
        static public string GetVariableValue(SolidEdgeDocument doc, string varName)
        {
            if (doc == null)
                return null;

            Variables vars = null;
            object VarOrDimObject = null;

            try
            {
                vars = (Variables)doc.Variables;

                try
                {
                    VarOrDimObject = vars.Translate(varName);
                }
                catch { }

                if (VarOrDimObject == null)
                    return null;


                variable variable;
                Dimension dimension;

                variable = VarOrDimObject as variable;
                if (variable != null)
                {
                    return (string)doc.UnitsOfMeasure.FormatUnit(variable.UnitsType, variable.Value, Type.Missing);
                }
                else
                {
                    dimension = VarOrDimObject as Dimension;
                    if (dimension != null)
                    {
                        return (string)doc.UnitsOfMeasure.FormatUnit(dimension.UnitsType, dimension.Value, Type.Missing);
                    }
                }
            }
            catch
            {
            }

            return null;
        }


        /// <summary>
        /// Dispatches on the runtime type of the source. For an occurrence, the lookup runs against
        /// its OccurrenceDocument, and any other source gives null.
        /// </summary>
        public static object GetVarOrDimObject(object source, VariableItem varItem)
        {

            if (source is SolidEdgeDocument)
            {
                return GetVarOrDimObject((SolidEdgeDocument)source, varItem);
            }
            else if (source is Occurrence)
            {
                return GetVarOrDimObject(((Occurrence)source).OccurrenceDocument, varItem);
            }

            return null;
        }

        public static object GetVarOrDimObject(Occurrence occ, VariableItem varItem)
        {
            return GetVarOrDimObject((SolidEdgeDocument)occ.OccurrenceDocument, varItem.Name);
        }

        public static object GetVarOrDimObject(Occurrence occ, string varName)
        {
            return GetVarOrDimObject((SolidEdgeDocument)occ.OccurrenceDocument, varName);
        }

        public static object GetVarOrDimObject(SolidEdgeDocument doc, VariableItem varItem)
        {
            return GetVarOrDimObject(doc, varItem.Name);
        }

        /// <summary>
        /// Looks the name up with Variables.Translate, with no null check or exception handling, so
        /// failures reach the caller, unlike in GetVariableValue.
        /// </summary>
        public static object GetVarOrDimObject(SolidEdgeDocument doc, string varName)
        {
            var vars = (Variables)doc.Variables;
            return vars.Translate(varName);
        }


        /// <summary>
        /// Scans every entry of Query("*") on the assembly and returns the first one that matches
        /// by name or by SystemName, so an item whose SystemName matches is found even after a
        /// rename. Returns null when nothing matches.
        /// </summary>
        public static object GetVarObject(AssemblyDocument asm, VariableItem varItem)
        {
            var vars = (Variables)asm.Variables;

            var vList = (VariableList)vars.Query("*");

            foreach (var vOrDim in vList)
            {
                var dim = vOrDim as Dimension;
                if (dim != null)
                {
                    // For dimensions, the name compared is the value of the indexer called with
                    // Type.Missing, while variables are compared by their Name property.
                    if (dim[Type.Missing] == varItem.Name || dim.SystemName == varItem.SystemName)
                        return vOrDim;
                }
                else
                {
                    var variable = vOrDim as variable;
                    if (variable != null)
                    {
                        if (variable.Name == varItem.Name || variable.SystemName == varItem.SystemName)
                            return vOrDim;
                    }
                }
            }
            return null;
        }
    }
}
