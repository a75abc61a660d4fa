/*
 * Places or repositions part occurrences in a Solid Edge assembly, swaps the source file of
 * assembly copies, and refreshes draft documents. PlacePart resolves a file reference, adds or
 * locates the occurrence, and builds a 4x4 position matrix from origin coordinate systems,
 * occurrence matrices and the inverse of a mate coordinate system. It then either writes that
 * matrix with PutMatrix or ties the part in place with a coordinate-system relation. The matrix
 * helpers turn jagged 4x4 arrays into the flat 16-value Array that PutMatrix takes. DraftUpdate
 * and DraftLayers open a draft according to an open strategy, switch to it when needed, do
 * per-sheet work, and switch back in their finally blocks. Failures the code detects are reported
 * through a false return and an outError message.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using SolidEdge.Assembly.Interop;
using SolidEdge.Draft.Interop;
using SolidEdge.Framework.Interop;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.DesignConfigAddin
{
    partial class SolidEdgeActions
    {
        /// <summary>
        /// Points one assembly copy of asmDoc at a new source file. OldAsmCopyRef picks the copy
        /// either by 1-based position (a plain integer or CP1 to CP5) or by matching the copy's
        /// name or source file name. Only the first match is changed, and the method returns true
        /// at once.
        /// </summary>
        public static bool ReplaceAssemblyCopy(AssemblyDocument asmDoc, string OldAsmCopyRef, string NewAsmCopyFile, bool copyIfMissing, out string outError)
        {
            outError = "";
            int raIndex = 0;
            // A numeric reference such as "3" selects the third copy. Text that does not parse
            // leaves raIndex at 0 and doByIndex false, so matching falls through to names.
            bool doByIndex = int.TryParse(OldAsmCopyRef, out raIndex);
            // ToUpperInvariant makes "cp2" and "CP2" equal. These aliases override the parse
            // result. Any other text keeps whatever TryParse produced.
            switch (OldAsmCopyRef.ToUpperInvariant())
            {
                case "CP1": doByIndex = true; raIndex = 1; break;
                case "CP2": doByIndex = true; raIndex = 2; break;
                case "CP3": doByIndex = true; raIndex = 3; break;
                case "CP4": doByIndex = true; raIndex = 4; break;
                case "CP5": doByIndex = true; raIndex = 5; break;
            }

            // The copies collection is 1-based, so the loop runs from 1 to CountEx inclusive. An
            // index of 0, a negative index, or an index above the count matches nothing and ends
            // in the error below.
            for (int i = 1; i <= asmDoc.AssemblyCopies.CountEx; i++)
            {
                AssemblyCopy assyCopy = asmDoc.AssemblyCopies.Item(i);

                if (doByIndex)
                {
                    if (i == raIndex)
                    {
                        // When copyIfMissing is set, the current source file is first copied to
                        // NewAsmCopyFile through PathUtil.CopyFileNoOverwrite, before the copy is
                        // pointed at that path.
                        if (copyIfMissing)
                            PathUtil.CopyFileNoOverwrite(assyCopy.SourceFilename, NewAsmCopyFile);

                        // IncludeAll is passed as the component option for the new source.
                        assyCopy.ChangeSource(NewAsmCopyFile, AssemblyCopyComponentConstants.seAssemblyCopyComponentsIncludeAll);

                        return true;
                    }
                }
                else
                {
                    // A copy matches on either its Name or its source file name. When several
                    // copies match, only the first in collection order is changed.
                    if (VBNetUtility.IsSameString(assyCopy.Name, OldAsmCopyRef) || PathUtil.IsSameFileName(assyCopy.SourceFilename, OldAsmCopyRef))
                    {
                        if (copyIfMissing)
                            PathUtil.CopyFileNoOverwrite(assyCopy.SourceFilename, NewAsmCopyFile);

                        assyCopy.ChangeSource(NewAsmCopyFile, AssemblyCopyComponentConstants.seAssemblyCopyComponentsIncludeAll);

                        return true;
                    }
                }
            }

            // Reached only when the loop found no copy by index or by name.
            outError = "ReplacePartCopy: Cannot find referenced link: " + OldAsmCopyRef;

            return false;
        }

        /// <summary>
        /// Adds a part to the main assembly or to a sub-assembly occurrence, or with
        /// options.Reposition moves an existing occurrence, then positions it by matrix or by
        /// coordinate-system relation. newModelKey is filled only for new placements. On any error
        /// after the occurrence exists, the finally block can delete a fresh placement when
        /// RollbackOnFail is set.
        /// </summary>
        public static bool PlacePart(SolidEdgeUtil.SolidEdgeContext context, string refKey, string newPartRef, double[][] posMX, PlacePartOptions options, out string newModelKey, out string outError)
        {
            Occurrence mdlOcc = null, newOcc = null;
            newModelKey = "";
            outError = "";

            GardeFen.BaseAddin.SolidEdgeAddIn.LogDebug("==== PlacePart: " + newPartRef, 1);

            try
            {
                string newPartFile = "";
                // The "$MAINASMKEY$" key targets the top assembly. Any other refKey is decoded as
                // an occurrence key, and that occurrence's document receives the part.
                bool isMainAsm = refKey == "$MAINASMKEY$";

                if (string.IsNullOrEmpty(newPartRef))
                {
                    outError = "PlacePart: " + ActionStrings.Unknown_Filesrc;
                    return false;
                }

                string placedPartRef = "";
                // A leading "#" marks an alternate reference. The text after it is matched against
                // the alternates of the referenced model.
                if (newPartRef.StartsWith("#"))
                {
                    placedPartRef = newPartRef.Substring(1);
                }

                string placedPartFile = "";
                // In reposition mode a relative reference is kept as typed and used to find an
                // existing occurrence, not resolved to a file on disk.
                if (options.Reposition && !PathUtil.IsFullPath(newPartRef))
                {
                    placedPartFile = newPartRef;
                }

                if (!isMainAsm)
                {
                    mdlOcc = SolidEdgeUtil.GetOccurrenceFromBase64Key(context, refKey);

                    if (mdlOcc == null)
                    {
                        outError = "PlacePart: " + ActionStrings.Unknown_Refkey;
                        return false;
                    }
                }

                // Alternate resolution order: an exact file-name match among the model's
                // alternates, then FileResolve against the assembly folder and the model's folder,
                // then MasterBasePath.
                if (!string.IsNullOrEmpty(placedPartRef))
                {
                    List<string> alternates = SolidEdgeUtil.GetAlternates(mdlOcc, false);

                    foreach (string altPartFile in alternates)
                    {
                        if (PathUtil.IsSameFileName(altPartFile, placedPartRef))
                        {
                            newPartFile = altPartFile;
                            break;
                        }
                    }

                    if (string.IsNullOrEmpty(newPartFile))
                    {
                        string asmDir = Path.GetDirectoryName(context.asmDoc.FullName);
                        string mdlDir = Path.GetDirectoryName(mdlOcc.OccurrenceFileName);

                        PathUtil.FileResolve(asmDir, mdlDir, placedPartRef, out newPartFile);
                    }

                    // MasterBasePath is tried only when it is configured and the file found so far
                    // does not exist.
                    if (!string.IsNullOrEmpty(context.MasterBasePath) && !File.Exists(newPartFile))
                    {
                        PathUtil.FileResolve(context.MasterBasePath, "", newPartFile, out newPartFile);
                    }

                    // The two errors separate "no path could be resolved" from "a path was
                    // resolved but the file is missing".
                    if (string.IsNullOrEmpty(newPartFile))
                    {
                        outError = "PlacePart: " + string.Format(LanguageManager.LNG("actions_cant_find_alt", "Cannot find alternate: {0}"), placedPartRef);
                        return false;
                    }
                    else if (!File.Exists(newPartFile))
                    {
                        outError = "PlacePart: " + string.Format(LanguageManager.LNG("actions_alt_not_found", "Alternate not found: {0}"), newPartFile);
                        return false;
                    }
                }
                else if (!string.IsNullOrEmpty(placedPartFile))
                {
                    newPartFile = placedPartFile;
                }
                else
                {
                    // A plain reference is used as given when the file exists. Otherwise it is
                    // resolved against the assembly folder and the model folder, which is "" for
                    // the main assembly.
                    newPartFile = newPartRef;

                    if (!File.Exists(newPartFile))
                    {
                        string asmDir = Path.GetDirectoryName(context.asmDoc.FullName);
                        string mdlDir = mdlOcc != null ? Path.GetDirectoryName(mdlOcc.OccurrenceFileName) : "";

                        PathUtil.FileResolve(asmDir, mdlDir, newPartFile, out newPartFile);
                    }

                    if (!string.IsNullOrEmpty(context.MasterBasePath) && !File.Exists(newPartFile))
                    {
                        PathUtil.FileResolve(context.MasterBasePath, "", newPartFile, out newPartFile);
                    }

                    if (!File.Exists(newPartFile))
                    {
                        outError = "PlacePart: File not found: " + newPartFile;
                        return false;
                    }
                }

                // Identity default. It is overwritten before any PutMatrix call.
                Array newMatrix = GetMatrixAsArray(MathUtil.EyeMatrix);
                SolidEdge.Framework.Interop.SolidEdgeDocument mdlDoc = null;

                if (mdlOcc != null)
                    mdlDoc = mdlOcc.OccurrenceDocument as SolidEdge.Framework.Interop.SolidEdgeDocument;

                SolidEdge.Framework.Interop.SolidEdgeDocument placeDoc = (SolidEdge.Framework.Interop.SolidEdgeDocument)context.asmDoc;

                AssemblyDocument placeAsmDoc = context.asmDoc;

                // placeAsmDoc receives the new occurrence. placeDoc is where an origin coordinate
                // system without OrigPart is looked up.
                if (!isMainAsm)
                {
                    placeDoc = mdlDoc;
                    placeAsmDoc = SolidEdgeUtil.AsAssemblyDocument(mdlDoc);
                }

                SubOccurrence repSubOcc;

                // A new placement adds the file as an adjustable or ordinary part and records its
                // key. Repositioning searches placeAsmDoc for an existing occurrence of
                // newPartFile and leaves newModelKey empty.
                if (!options.Reposition)
                {
                    if (options.Adjustable)
                    {
                        newOcc = placeAsmDoc.Occurrences.AddAsAdjustablePart(newPartFile);
                    }
                    else
                    {
                        newOcc = placeAsmDoc.Occurrences.AddByFilename(newPartFile, Type.Missing);
                    }

                    newModelKey = SolidEdgeUtil.GetBase64RefKeyFromOccurrence(newOcc, null);
                }
                else
                {
                    newOcc = SolidEdgeUtil.LocateOccurrence(placeAsmDoc, newPartFile, true, out repSubOcc);
                }

                // Covers a failed search in reposition mode as well as an add that returned
                // nothing.
                if (newOcc == null)
                {
                    outError = "PlacePart: Cannot locate occurrence for: " + Path.GetFileName(newPartFile);
                    return false;
                }

                if (!string.IsNullOrEmpty(options.ModelName))
                {
                    try
                    {
                        // A rename failure sets outError, so the finally block removes the new
                        // occurrence when RollbackOnFail is on.
                        newOcc.Name = options.ModelName;
                    }
                    catch
                    {
                        outError = "PlacePart: Cannot rename placed part to: " + options.ModelName;
                        return false;
                    }
                }

                // For a matrix placement in the main assembly, the assembly is updated through
                // UpdateModel before its coordinate systems are read. If that update fails, its
                // error is returned.
                if (!string.IsNullOrEmpty(options.OrigCSys) && !options.UseCSysMate && isMainAsm)
                {
                    if (!UpdateModel(context, "$MAINASMKEY$", out outError)) return false;
                }

                int tryCount = 5;
                // The caller's matrix is kept here so every retry pass starts from the same input.
                double[][] basePosMX = posMX;

                SolidEdge.Framework.Interop.SolidEdgeDocument newModelDoc = null;
                SolidEdge.Framework.Interop.Reference mdlCsysRef = null;
                SolidEdge.Part.Interop.CoordinateSystem mdlCsys = null;

                // This loop runs once for every path except the csys-mate path. There, a failed
                // CreateReferenceCSys is retried up to five times, waiting for idle about 500 ms
                // each time. On each retry newModelDoc and the csys locals are read again, and
                // posMX is recomputed from the caller's value.
                while (true)
                {
                    newModelDoc = newOcc.OccurrenceDocument as SolidEdge.Framework.Interop.SolidEdgeDocument;

                    mdlCsysRef = null;
                    mdlCsys = null;
                    posMX = basePosMX;

                    // With no origin coordinate system, posMX is applied unchanged in the placing
                    // document's space.
                    if (string.IsNullOrEmpty(options.OrigCSys))
                    {
                        break;
                    }

                    // The origin coordinate system is looked up in placeDoc itself. posMX is
                    // multiplied by the csys matrix, so an identity posMX puts the part exactly on
                    // that coordinate system.
                    if (string.IsNullOrEmpty(options.OrigPart))
                    {
                        mdlCsys = SolidEdgeUtil.GetCSysByName(placeDoc, options.OrigCSys);

                        if (mdlCsys == null)
                        {
                            outError = "PlacePart: Origin CSys non found: " + options.OrigCSys;
                            return false;
                        }

                        var csysMX = SolidEdgeUtil.GetCSysMatrix(mdlCsys);
                        posMX = MathUtil.MultiplyMatrix(posMX, csysMX);

                        // This path creates no reference, so mdlCsysRef stays null and a later
                        // csys mate uses mdlCsys directly.
                        break;
                    }
                    else
                    {
                        Occurrence mdlPartOcc = null;
                        SubOccurrence mdlSubOcc = null;

                        // LAST_PLACED resolves the key of a previous placement from the options to
                        // an occurrence, with no sub-occurrence.
                        if (options.OrigPart == "LAST_PLACED")
                        {
                            if (string.IsNullOrEmpty(options.LastPlacedModelKey))
                            {
                                outError = "PlacePart: Cannot use LAST_PLACED without a previously placed part.";
                                return false;
                            }

                            mdlPartOcc = SolidEdgeUtil.GetOccurrenceFromBase64Key(context, options.LastPlacedModelKey);

                            if (mdlPartOcc == null)
                            {
                                outError = "PlacePart: Subpart for target csys not found using LAST_PLACED.";
                                return false;
                            }
                        }
                        else if (options.OrigPart == "LAST_SELECTED")
                        {
                            // LAST_SELECTED uses the last key of the current selection. It may
                            // resolve to a sub-occurrence.
                            List<string> modelKeys = SolidEdgeUtil.GetBase64RefKeysFromSelectedModels(context.asmDoc);

                            if (modelKeys == null || modelKeys.Count() == 0)
                            {
                                outError = "PlacePart: Cannot use LAST_SELECTED without a previously selected part.";
                                return false;
                            }

                            SolidEdgeUtil.GetOccurrenceFromBase64Key(context, modelKeys.Last(), out mdlPartOcc, out mdlSubOcc);

                            if (mdlPartOcc == null && mdlSubOcc == null)
                            {
                                outError = "PlacePart: Subpart for target csys not found using LAST_SELECTED.";
                                return false;
                            }
                        }
                        else
                        {
                            // Any other OrigPart value is tried first as an encoded key, then as
                            // an occurrence reference through LocateOccurrence with false and then
                            // true as its third argument.
                            string origRefKey;

                            if (SolidEdgeUtil.DecodeBase64RefKey(options.OrigPart, out origRefKey))
                            {
                                SolidEdgeUtil.GetOccurrenceFromBase64Key(context, origRefKey, out mdlPartOcc, out mdlSubOcc);

                                if (mdlPartOcc == null && mdlSubOcc == null)
                                {
                                    outError = "PlacePart: Subpart for target csys not found using KEY.";
                                    return false;
                                }

                                // A key that resolves only to a sub-occurrence is given its
                                // occurrence form, so the null check below passes.
                                if (mdlPartOcc == null)
                                    mdlPartOcc = mdlSubOcc.ThisAsOccurrence;
                            }

                            if (mdlPartOcc == null)
                            {
                                mdlPartOcc = SolidEdgeUtil.LocateOccurrence(placeAsmDoc, options.OrigPart, false, out repSubOcc);
                            }

                            if (mdlPartOcc == null)
                            {
                                SolidEdgeUtil.LocateOccurrence(placeAsmDoc, options.OrigPart, true, out mdlPartOcc, out mdlSubOcc);
                            }

                            if (mdlPartOcc == null)
                            {
                                outError = "PlacePart: Subpart for target csys not found: " + options.OrigPart;
                                return false;
                            }
                        }

                        // The origin coordinate system is read from the document of the
                        // sub-occurrence when there is one, otherwise from the occurrence.
                        SolidEdge.Framework.Interop.SolidEdgeDocument mdlPartDoc = SolidEdgeUtil.GetOccurrenceDocument(mdlPartOcc, mdlSubOcc);
                        mdlCsys = SolidEdgeUtil.GetCSysByName(mdlPartDoc, options.OrigCSys);

                        if (mdlCsys == null)
                        {
                            outError = "PlacePart: Origin CSys on subpart non found: " + options.OrigCSys;
                            return false;
                        }

                        var destMX = SolidEdgeUtil.GetCSysMatrix(mdlCsys);
                        double[][] origMX;

                        // For a nested part, the chained sub-occurrence matrix gives its
                        // placement. A direct occurrence uses its own matrix.
                        if (mdlSubOcc != null)
                        {
                            origMX = GetSubOccReferenceMatrix(mdlSubOcc);
                        }
                        else
                        {
                            origMX = SolidEdgeUtil.GetOccMatrix(mdlPartOcc);
                        }
                        
                        // The result is destMX × (origMX × posMX). For an identity posMX this is
                        // destMX × origMX: the csys matrix in its part, combined with that part's
                        // placement.
                        posMX = MathUtil.MultiplyMatrix(origMX, posMX);
                        posMX = MathUtil.MultiplyMatrix(destMX, posMX);

                        // Without a csys mate, the loop ends here and the matrix is written after
                        // the MateCSys step.
                        if (!options.UseCSysMate)
                        {
                            break;
                        }

                        bool rcsys_ok = false;
                        // Used only in the failure message.
                        bool rsuse = mdlSubOcc != null;

                        try
                        {
                            try
                            {
                                // On success, rcsys_ok stops the finally block from writing the
                                // matrix, because the relation added later positions the part.
                                mdlCsysRef = SolidEdgeUtil.CreateReferenceCSys(mdlPartOcc, mdlSubOcc, mdlCsys);
                                rcsys_ok = true;
                            }
                            catch (Exception ex)
                            {
                                // When retries remain, the failure is logged and the loop starts a
                                // new pass. Otherwise the failure is thrown as an
                                // ApplicationException, which the outer catch turns into outError.
                                if (tryCount > 0)
                                {
                                    GardeFen.BaseAddin.SolidEdgeAddIn.LogDebug("PlacePart Exception: " + ex.Message + " - StackTrace: " + ex.StackTrace, 1);

                                    tryCount--;

                                    SolidEdgeUtil.WaitForIdleWithTimeout(context.seApp, 500);

                                    // posMX is reset to the caller's value at the start of the
                                    // next pass before it is multiplied again.
                                    continue;
                                }

                                throw new ApplicationException(string.Format("CreateReferenceCSys failed. SubOcc={0}", rsuse), ex.InnerException);
                            }

                            break;
                        }
                        finally
                        {
                            // This finally block also runs on continue and on throw. Each failed
                            // attempt therefore leaves the part placed by matrix even if no
                            // relation is made.
                            if (!rcsys_ok)
                            {
                                newMatrix = GetMatrixAsArray(posMX);
                                newOcc.PutMatrix(ref newMatrix, true);
                            }
                        }
                    }
                }

                // MateCSys names a coordinate system in the placed part's own document.
                if (!string.IsNullOrEmpty(options.MateCSys))
                {
                    SolidEdge.Part.Interop.CoordinateSystem placedCsys;

                    placedCsys = SolidEdgeUtil.GetCSysByName(newModelDoc, options.MateCSys);

                    if (placedCsys == null)
                    {
                        outError = "PlacePart: Mate CSys non found: " + options.MateCSys;
                        return false;
                    }

                    // For a csys mate, existing relations on the new occurrence are removed first.
                    // A coordinate-system relation is then added to the origin: the created
                    // reference if there is one, otherwise mdlCsys, which falls back to the "Base"
                    // csys of placeDoc. The method returns here without calling PutMatrix.
                    if (options.UseCSysMate)
                    {
                        Relations3d newOcc_Relations3d = (Relations3d)newOcc.Relations3d;

                        SolidEdgeUtil.DeleteRelations3D(newOcc_Relations3d);

                        if (mdlCsys == null)
                            mdlCsys = SolidEdgeUtil.GetCSysByName(placeDoc, "Base");

                        SolidEdge.Framework.Interop.Reference placedCsysRef = (SolidEdge.Framework.Interop.Reference)placeAsmDoc.CreateReference(newOcc, placedCsys);

                        if (mdlCsysRef != null)
                        {
                            placeAsmDoc.Relations3d.AddCoordinateSystem(mdlCsysRef, placedCsysRef);
                        }
                        else
                        {
                            placeAsmDoc.Relations3d.AddCoordinateSystem(mdlCsys, placedCsysRef);
                        }

                        return true;
                    }
                    else
                    {
                        // Multiplying by the inverse of the placed csys matrix makes the named
                        // csys, not the part origin, land on the target. With an identity posMX
                        // the result is that inverse.
                        double[][] placedMX = SolidEdgeUtil.GetCSysMatrix(placedCsys);

                        placedMX = MathUtil.InverseMatrix(placedMX);

                        posMX = MathUtil.MultiplyMatrix(placedMX, posMX);
                    }
                }

                // The final matrix for every path that does not end in a csys mate.
                newMatrix = GetMatrixAsArray(posMX);
                newOcc.PutMatrix(ref newMatrix, true);

                return true;
            }
            catch (Exception ex)
            {
                // Frame 0 is the frame where the exception was thrown. Line and column are 0 when
                // no debug symbols are available.
                StackTrace stackTrace = new StackTrace(ex, true);

                string SourceToString = (stackTrace.GetFrame(0).GetMethod().ReflectedType).Name;

                string LineAndColunm = String.Format("Line: {0} Column: {1}"
                                                 , stackTrace.GetFrame(0).GetFileLineNumber()
                                                 , stackTrace.GetFrame(0).GetFileColumnNumber());

                GardeFen.BaseAddin.SolidEdgeAddIn.LogDebug("PlacePart Exception: " + ex.Message + " - Source: " + SourceToString + " " + LineAndColunm + " StackTrace: " + ex.StackTrace, 1);

                outError = ex.Message;

                return false;
            }
            finally
            {
                // Rollback removes only fresh placements, never repositioned parts, and only when
                // an error text was set.
                if (options.RollbackOnFail && !options.Reposition && !string.IsNullOrEmpty(outError) && newOcc != null)
                {
                    newOcc.Delete();
                }

                // The COM reference to the occurrence is released on every exit once one exists.
                if (newOcc != null) Marshal.ReleaseComObject(newOcc);
            }
        }

        /// <summary>
        /// Combines a sub-occurrence's own matrix with each SubOccurrence parent's matrix, walking
        /// up until the parent is no longer a SubOccurrence. For two levels the result is M_self ×
        /// M_parent. Each parent is multiplied on the right.
        /// </summary>
        private static double[][] GetSubOccReferenceMatrix(SubOccurrence subocc)
        {
            double[][] result = SolidEdgeUtil.GetOccMatrix(SolidEdgeUtil.GetAsOccurrence(subocc));

            while (subocc.Parent is SubOccurrence)
            {
                double[][] subOccMX = SolidEdgeUtil.GetOccMatrix(SolidEdgeUtil.GetAsOccurrence(subocc.Parent));

                result = MathUtil.MultiplyMatrix(result, subOccMX);

                subocc = subocc.Parent as SubOccurrence;
            }

            return result;
        }

        /// <summary>
        /// Flattens a 4x4 jagged matrix row by row: element [r][c] goes to index r*4+c, so [1][2]
        /// lands at 6. Each row needs at least four entries.
        /// </summary>
        private static Array GetMatrixAsArray(double[][] posMX)
        {
            Array newMatrix = Array.CreateInstance(typeof(double), 16);
            newMatrix.SetValue(posMX[0][0], 0);
            newMatrix.SetValue(posMX[0][1], 1);
            newMatrix.SetValue(posMX[0][2], 2);
            newMatrix.SetValue(posMX[0][3], 3);
            newMatrix.SetValue(posMX[1][0], 4);
            newMatrix.SetValue(posMX[1][1], 5);
            newMatrix.SetValue(posMX[1][2], 6);
            newMatrix.SetValue(posMX[1][3], 7);
            newMatrix.SetValue(posMX[2][0], 8);
            newMatrix.SetValue(posMX[2][1], 9);
            newMatrix.SetValue(posMX[2][2], 10);
            newMatrix.SetValue(posMX[2][3], 11);
            newMatrix.SetValue(posMX[3][0], 12);
            newMatrix.SetValue(posMX[3][1], 13);
            newMatrix.SetValue(posMX[3][2], 14);
            newMatrix.SetValue(posMX[3][3], 15);

            return newMatrix;
        }

        /// <summary>
        /// Rebuilds a 4x4 jagged matrix from a flat 16-value Array in the same row order as
        /// GetMatrixAsArray. Each element must hold a boxed double, or the cast throws.
        /// </summary>
        private static double[][] GetMatrixFromArray(Array posMX)
        {
            double[] line1 = new double[] { (double)posMX.GetValue(0), (double)posMX.GetValue(1), (double)posMX.GetValue(2), (double)posMX.GetValue(3) };
            double[] line2 = new double[] { (double)posMX.GetValue(4), (double)posMX.GetValue(5), (double)posMX.GetValue(6), (double)posMX.GetValue(7) };
            double[] line3 = new double[] { (double)posMX.GetValue(8), (double)posMX.GetValue(9), (double)posMX.GetValue(10), (double)posMX.GetValue(11) };
            double[] line4 = new double[] { (double)posMX.GetValue(12), (double)posMX.GetValue(13), (double)posMX.GetValue(14), (double)posMX.GetValue(15) };

            List<double[]> matrix = new List<double[]>() { line1, line2, line3, line4 };

            return matrix.ToArray();
        }

        /// <summary>
        /// Opens a draft file in the mode chosen by options.OpenStrategy and runs DraftUpdateByDoc
        /// on it. The draft is closed with save only when the helper reported that this call opened
        /// it and CloseWithSave is set. The finally block restores the active document when the
        /// strategy asks for it and releases the draft's COM reference.
        /// </summary>
        public static bool DraftUpdate(SolidEdge.Framework.Interop.Application seApp, string file, DraftUpdateOptions options, out string outError)
        {
            outError = "";
            bool closeDoc = false;
            SolidEdgeDocument startDoc = null;
            DraftDocument dftDoc = null;

            try
            {
                // The active document is captured before opening, so it can be switched back to
                // afterwards.
                startDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                SolidEdgeUtil.OpenModeEnum openMode = GetOpenModeForOpenStrategy(options.OpenStrategy);

                try
                {
                    dftDoc = SolidEdgeUtil.GetDraftDocumentFromFile(seApp, file, openMode, out closeDoc);
                }
                catch (FileNotFoundException)
                {
                    outError = "File not found: " + file;
                }

                // A null draft covers both the missing-file case and any other load that returns
                // nothing.
                if (dftDoc == null)
                {
                    outError = "Cannot load draft file: " + file;
                    return false;
                }

                if (GetMustSwitchForOpenStrategy(options.OpenStrategy)) SwitchToDoc(dftDoc);

                bool success = DraftUpdateByDoc(seApp, dftDoc, options, out outError);

                if (closeDoc && options.CloseWithSave)
                {
                    dftDoc.Close(true);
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
                if (startDoc != null)
                {
                    if (GetMustSwitchBackForOpenStrategy(options.OpenStrategy)) SwitchToDoc(startDoc);
                }

                if (dftDoc != null) Marshal.ReleaseComObject(dftDoc);
            }
        }

        /// <summary>
        /// Updates every sheet of the working section, then refreshes document-wide text,
        /// dimensions, parts lists and tables. DelayCompute is turned off for the work and restored
        /// in the finally block, even after a failure.
        /// </summary>
        public static bool DraftUpdateByDoc(SolidEdge.Framework.Interop.Application seApp, DraftDocument dftDoc, DraftUpdateOptions options, out string outError)
        {
            outError = "";
            bool saveDelayCompute = seApp.DelayCompute;
            SolidEdge.Draft.Interop.Sheet startSheet = dftDoc.ActiveSheet;

            try
            {
                seApp.ScreenUpdating = true;
                seApp.DelayCompute = false;

                foreach (SolidEdge.Draft.Interop.Sheet sheet in dftDoc.Sections.WorkingSection.Sheets)
                {
                    sheet.Activate();

                    // Views are captured before any update, and the full list is passed to each
                    // ViewUpdate call.
                    List<CachedDrawingView> cachedViews = new List<CachedDrawingView>();

                    // Capturar local de cada View e suas referencias
                    foreach (DrawingView drawingView in sheet.DrawingViews)
                    {
                        cachedViews.Add(new CachedDrawingView(drawingView));
                    }

                    // Ajustar docs referenciados e atualizar 
                    foreach (CachedDrawingView cachedView in cachedViews)
                    {
                        // The first failing view stops the whole update with its error. Sheets
                        // handled before it stay updated.
                        if (!ViewUpdate(sheet, cachedViews, cachedView, options, out outError)) return false;
                    }

                    // Centrar papel
                    foreach (CachedDrawingView cachedView in cachedViews)
                    {
                        cachedView.CenterView(cachedView);
                    }

                    // Alerts are switched off around command 57083 and the dimension tracker
                    // clearing. This runs once per sheet and again on the start sheet after all
                    // sheets are done.
                    seApp.DisplayAlerts = false;
                    dftDoc.ClearAllDimensionTrackerEntries();
                    StartCommand(seApp, 57083);
                    dftDoc.ClearAllDimensionTrackerEntries();
                    seApp.DisplayAlerts = true;
                }

                // Lets pending work finish before the original sheet is activated again.
                seApp.DoIdle();
                startSheet.Activate();
                seApp.DisplayAlerts = false;
                dftDoc.ClearAllDimensionTrackerEntries();
                StartCommand(seApp, 57083);
                dftDoc.ClearAllDimensionTrackerEntries();
                seApp.DisplayAlerts = true;

                seApp.DoIdle();
                // Property text, retrieved dimensions and annotations, parts lists and tables are
                // refreshed once per document, after all sheets.
                dftDoc.UpdatePropertyTextCacheAndDisplay();
                dftDoc.UpdatePropertyTextDisplay();
                dftDoc.UpdateRetrievedDimensionsAndAnnotations();

                if (dftDoc.PartsLists != null && dftDoc.PartsLists.Count > 0)
                {
                    foreach (PartsList parts in dftDoc.PartsLists)
                    {
                        parts.Update();
                    }
                }

                if (dftDoc.Tables != null && dftDoc.Tables.Count > 0)
                {
                    foreach (Table table in dftDoc.Tables)
                    {
                        table.Update();
                    }
                }
                
                return true;
            }
            catch (Exception e)
            {
                outError = e.Message;
                return false;
            }
            finally
            {
                seApp.DelayCompute = saveDelayCompute;
            }
        }

        /// <summary>
        /// Opens a draft by the same open-strategy steps as DraftUpdate and passes the layers text
        /// to LayerUpdate for each sheet of the working section. It stops at the first failing
        /// sheet. Closing, switching back and COM release follow the same rules as DraftUpdate.
        /// </summary>
        public static bool DraftLayers(SolidEdge.Framework.Interop.Application seApp, string file, string layers, DraftUpdateOptions options, out string outError)
        {
            outError = "";
            bool closeDoc = false;
            SolidEdgeDocument startDoc = null;
            DraftDocument dftDoc = null;

            try
            {
                startDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                SolidEdgeUtil.OpenModeEnum openMode = GetOpenModeForOpenStrategy(options.OpenStrategy);

                try
                {
                    dftDoc = SolidEdgeUtil.GetDraftDocumentFromFile(seApp, file, openMode, out closeDoc);
                }
                catch (FileNotFoundException)
                {
                    outError = "File not found: " + file;
                }

                if (dftDoc == null)
                {
                    outError = "Cannot load draft file: " + file;
                    return false;
                }
                
                if (GetMustSwitchForOpenStrategy(options.OpenStrategy)) SwitchToDoc(dftDoc);

                seApp.ScreenUpdating = true;

                foreach (SolidEdge.Draft.Interop.Sheet sheet in dftDoc.Sections.WorkingSection.Sheets)
                {
                    if (!LayerUpdate(sheet, layers, options, out outError)) return false;
                }

                seApp.DelayCompute = false;

                if (closeDoc && options.CloseWithSave)
                {
                    dftDoc.Close(true);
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
                if (startDoc != null)
                {
                    if (GetMustSwitchBackForOpenStrategy(options.OpenStrategy)) SwitchToDoc(startDoc);
                }

                if (dftDoc != null) Marshal.ReleaseComObject(dftDoc);
            }
        }
    }
}
