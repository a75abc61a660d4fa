/*
 * Static helpers on the partial SolidEdgeUtil class that read face styles, coordinate systems,
 * draft sheets and views, and occurrence matrices and parent chains from Solid Edge COM objects,
 * and that build references and change the selection. Part, sheet-metal and assembly documents are
 * handled by trying a cast to each document type in turn, so a document of any other type gives an
 * empty or null result. The file-based readers open a document through GetDocumentFromFile, read
 * it, close it if it was loaded hidden, reactivate the previous active document and release the
 * COM object. The occurrence helpers walk from a SubOccurrence up through its parents to a plain
 * Occurrence, and the two reference builders use that walk to wrap references one level at a time.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

using SolidEdge.Framework.Interop;
using SolidEdge.Part.Interop;
using SolidEdge.Assembly.Interop;
using SolidEdge.Draft.Interop;
using GardeFen.VisualBasic.Utility;
using System.Numerics;

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        #region FaveStyle

        /// <summary>
        /// Looks up a face style by name in the document's FaceStyles collection, trying the part,
        /// sheet-metal and assembly casts in that order. Any exception from the lookup is swallowed
        /// and the next cast is tried, so the result is null for a null document, an unmatched type
        /// or a name the collection does not find.
        /// </summary>
        public static FaceStyle GetFaceStyle(SolidEdgeDocument doc , string stylename)
        {
            if (doc == null) return null;
            
            FaceStyles faceStyles = null;
            PartDocument partDoc = doc as PartDocument;
            if (partDoc != null)
            {
                // If FaceStyles is not of the expected type, the as cast gives null, the Item call
                // below throws, and the empty catch swallows that as well.
                faceStyles = partDoc.FaceStyles as FaceStyles;
                try {
                    return faceStyles.Item(stylename);
                } catch { }
            }
            SheetMetalDocument smDoc = doc as SheetMetalDocument;
            if (smDoc != null)
            {
                faceStyles = smDoc.FaceStyles as FaceStyles;
                try
                {
                    return faceStyles.Item(stylename);
                }
                catch { }
            }
            AssemblyDocument asmDoc = doc as AssemblyDocument;
            if (asmDoc != null)
            {
                faceStyles = asmDoc.FaceStyles as FaceStyles;
                try
                {
                    return faceStyles.Item(stylename);
                }
                catch { }
            }
            return null;
        }

        /// <summary>
        /// Extension method that returns the StyleName of each face style in collection order. A
        /// null document returns null rather than an empty list, while a document of another type
        /// returns an empty list.
        /// </summary>
        public static List<string> GetFaceStyles(this SolidEdgeDocument doc)
        {
            List<string> styleNames = new List<string>();
            if (doc == null) return null;

            FaceStyles faceStyles = null;
            PartDocument partDoc = doc as PartDocument;
            if (partDoc != null)
            {
                faceStyles = partDoc.FaceStyles as FaceStyles;
                if (faceStyles != null)
                {
                    foreach (FaceStyle fs in faceStyles)
                    {
                        styleNames.Add(fs.StyleName);
                    }
                    // Releases the collection's wrapper once its names are copied, so faceStyles
                    // must not be used after this point.
                    Marshal.ReleaseComObject(faceStyles);
                }
            }
            SheetMetalDocument smDoc = doc as SheetMetalDocument;
            if (smDoc != null)
            {
                faceStyles = smDoc.FaceStyles as FaceStyles;
                if (faceStyles != null)
                {
                    foreach (FaceStyle fs in faceStyles)
                    {
                        styleNames.Add(fs.StyleName);
                    }
                    Marshal.ReleaseComObject(faceStyles);
                }

            }
            AssemblyDocument asmDoc = doc as AssemblyDocument;
            if (asmDoc != null)
            {
                faceStyles = asmDoc.FaceStyles as FaceStyles;
                if (faceStyles != null)
                {
                    foreach (FaceStyle fs in faceStyles)
                    {
                        styleNames.Add(fs.StyleName);
                    }
                    Marshal.ReleaseComObject(faceStyles);
                }
            }
            return styleNames;
        }

        #endregion

        #region Functions for CSys Attributes

        /// <summary>
        /// In file context, get CSys name list from a file
        /// </summary>
        /// <param name="seApp"></param>
        /// <param name="seFile"></param>
        /// <returns></returns>
        public static List<string> GetCSysByFile(Application seApp, string seFile)
        {
            List<string> strCSysNames = new List<string>();

            // GetDocumentFromFile sets this flag to true when it had to load the file hidden. In
            // that case this method owns the document: it closes it without saving and reactivates
            // the previous active document in finally.
            bool bOpenDocInvisible = false;
            SolidEdgeDocument activeDoc = null;
            SolidEdgeDocument seDoc = null;

            try
            {
                activeDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                seDoc = GetDocumentFromFile(seApp, seFile, OpenModeEnum.LoadHiddenIfMissing, out bOpenDocInvisible);
                strCSysNames = GetCSysList(seDoc);

                if (bOpenDocInvisible)
                    seDoc.Close(false);

                return strCSysNames;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (activeDoc != null && bOpenDocInvisible)
                {
                    activeDoc.Activate();
                }

                // The wrapper is released whether or not the document was closed, so callers never
                // receive seDoc itself, only the copied names.
                if (seDoc != null)
                {
                    Marshal.ReleaseComObject(seDoc);
                }
            }
        }

        /// <summary>
        /// In AsmDocument Context, get CSys name list from a subpart in assemhly
        /// </summary>
        /// <param name="context"></param>
        /// <param name="AsmRefKey"></param>
        /// <param name="subPartName"></param>
        /// <returns></returns>
        public static List<string> GetCSysList(SolidEdgeContext context, string AsmRefKey, string subPartName)
        {
            // If the key does not resolve to an assembly, an empty list is returned. A sub-part
            // name that does not resolve gives an empty list too, because GetCSysList matches no
            // cast for a null document.
            AssemblyDocument asmDoc = GetDocumentFromBase64Key(context, AsmRefKey, "") as AssemblyDocument;

            if (asmDoc == null)
                return new List<string>();

            SolidEdgeDocument subDoc = GetDocumentFromSubPartName(asmDoc, subPartName);
            return GetCSysList(subDoc);
        }



        public static List<string> GetCSysList(SolidEdgeContext context, string RefKey)
        {
            SolidEdgeDocument doc = GetDocumentFromBase64Key(context, RefKey, "");

            return GetCSysList(doc);
        }

        /// <summary>
        /// Collects the EdgebarName of every coordinate system in collection order. A null document
        /// or one of another type yields an empty list, because every as cast then gives null.
        /// </summary>
        public static List<string> GetCSysList(SolidEdgeDocument doc)
        {
            List<String> strCSysNames = new List<string>();

            PartDocument partDoc = doc as PartDocument;
            if (partDoc != null)
            {
                foreach ( SolidEdge.Part.Interop.CoordinateSystem csys in partDoc.CoordinateSystems)
                {
                    strCSysNames.Add(csys.EdgebarName);
                }
            }

            SheetMetalDocument smDoc = doc as SheetMetalDocument;
            if (smDoc != null)
            {
                foreach (SolidEdge.Part.Interop.CoordinateSystem csys in smDoc.CoordinateSystems)
                {
                    strCSysNames.Add(csys.EdgebarName);
                }
            }

            AssemblyDocument asmDoc = doc as AssemblyDocument;
            if (asmDoc != null)
            {
                foreach (SolidEdge.Part.Interop.CoordinateSystem csys in asmDoc.CoordinateSystems)
                {
                    strCSysNames.Add(csys.EdgebarName);
                }
            }
            return strCSysNames;
        }

        /// <summary>
        /// Matching ignores case (the third argument to String.Compare is true), and the first
        /// match is returned. For example, "CSYS1" finds a system shown as "Csys1". Returns null if
        /// nothing matches or the document type is not handled.
        /// </summary>
        public static SolidEdge.Part.Interop.CoordinateSystem GetCSysByName(SolidEdgeDocument doc , string csysname)
        {
            PartDocument partDoc = doc as PartDocument;
            if (partDoc != null)
            {
                foreach (SolidEdge.Part.Interop.CoordinateSystem csys in partDoc.CoordinateSystems)
                {
                    if (String.Compare(csysname, csys.EdgebarName, true) == 0)
                        return csys;
                }
            }

            SheetMetalDocument smDoc = doc as SheetMetalDocument;
            if (smDoc != null)
            {
                foreach (SolidEdge.Part.Interop.CoordinateSystem csys in smDoc.CoordinateSystems)
                {
                    if (String.Compare(csysname, csys.EdgebarName, true) == 0)
                        return csys;
                }
            }

            AssemblyDocument asmDoc = doc as AssemblyDocument;
            if (asmDoc != null)
            {
                foreach (SolidEdge.Part.Interop.CoordinateSystem csys in asmDoc.CoordinateSystems)
                {
                    if (String.Compare(csysname, csys.EdgebarName, true) == 0)
                        return csys;
                }
            }
            return null;
        }

        public static double[][] GetCSysMatrix(SolidEdge.Part.Interop.CoordinateSystem csys)
        {
            double[][] matrix;
            // These start as boxed 0.0 because GetOrientation returns the axis components through
            // object out parameters. The casts below unbox them and would throw
            // InvalidCastException if a component came back as anything other than a double.
            object xAxisX = 0.0;
            object xAxisY = 0.0;
            object xAxisZ = 0.0;
            object yAxisX = 0.0;
            object yAxisY = 0.0;
            object yAxisZ = 0.0;

            // Edge bar vectors should always be unit vectors.
            // Setting normalize to false.
            csys.GetOrientation(
               out xAxisX,
               out xAxisY,
               out xAxisZ,
               out yAxisX,
               out yAxisY,
               out yAxisZ,
               false, false);

            double xAxisXd = (double)xAxisX;
            double xAxisYd = (double)xAxisY;
            double xAxisZd = (double)xAxisZ;
            double yAxisXd = (double)yAxisX;
            double yAxisYd = (double)yAxisY;
            double yAxisZd = (double)yAxisZ;
            // The X and Y axis directions are passed to MathUtil.TransformMatrix, which builds the
            // returned matrix. The Z axis is not read here.
            matrix = MathUtil.TransformMatrix(xAxisXd, xAxisYd, xAxisZd, yAxisXd, yAxisYd, yAxisZd);
            return matrix;
        }

        public static double[][] GetOccMatrix(SolidEdge.Assembly.Interop.Occurrence occ)
        {
            // GetMatrix fills a 16-element double array passed by ref, which is then split into
            // four rows of four.
            Array array = Array.CreateInstance(typeof(double), 16);
            occ.GetMatrix(ref array);
            
            return GetMatrixFromArray(array);
        }



        /// <summary>
        /// Flattens a 4x4 jagged matrix row by row into 16 slots at index row*4+col. For example,
        /// posMX[2][3] goes to slot 11. It is the inverse of GetMatrixFromArray, and each row must
        /// have at least four entries.
        /// </summary>
        private static Array GetMatrixAsArray(double[][] posMX)
        {
            Array times = Array.CreateInstance(typeof(double), 16);
            times.SetValue(posMX[0][0], 0);
            times.SetValue(posMX[0][1], 1);
            times.SetValue(posMX[0][2], 2);
            times.SetValue(posMX[0][3], 3);
            times.SetValue(posMX[1][0], 4);
            times.SetValue(posMX[1][1], 5);
            times.SetValue(posMX[1][2], 6);
            times.SetValue(posMX[1][3], 7);
            times.SetValue(posMX[2][0], 8);
            times.SetValue(posMX[2][1], 9);
            times.SetValue(posMX[2][2], 10);
            times.SetValue(posMX[2][3], 11);
            times.SetValue(posMX[3][0], 12);
            times.SetValue(posMX[3][1], 13);
            times.SetValue(posMX[3][2], 14);
            times.SetValue(posMX[3][3], 15);
            return times;
        }

        private static double[][] GetMatrixFromArray(Array posMX)
        {

            // Each element is cast with (double), so the array must hold at least 16 doubles.
            // Element 5, for example, becomes row 1, column 1.
            double[] d1 = new double[] {(double)posMX.GetValue(0), (double)posMX.GetValue(1), (double)posMX.GetValue(2), (double)posMX.GetValue(3) };
            double[] d2 = new double[] {(double)posMX.GetValue(4), (double)posMX.GetValue(5), (double)posMX.GetValue(6), (double)posMX.GetValue(7) };
            double[] d3 = new double[] {(double)posMX.GetValue(8), (double)posMX.GetValue(9), (double)posMX.GetValue(10), (double)posMX.GetValue(11) };
            double[] d4 = new double[] {(double)posMX.GetValue(12), (double)posMX.GetValue(13), (double)posMX.GetValue(14), (double)posMX.GetValue(15) };

            List<double[]> matrix = new List<double[]>() { d1, d2, d3, d4 };
            return matrix.ToArray();
        }

        #endregion

        #region Functions for Sheet Attributes

        /// <summary>
        /// Follows the same open, read, close-if-hidden, reactivate and release sequence as
        /// GetCSysByFile. If AsDraftDocument gives null, the result is an empty list.
        /// </summary>
        public static List<SheetInfo> GetSheetInfoByFile(Application seApp, string seFile, bool background)
        {
            List<SheetInfo> sheetInfoList = new List<SheetInfo>();

            bool bOpenDocInvisible = false;
            SolidEdgeDocument activeDoc = null;
            SolidEdgeDocument seDoc = null;

            try
            {
                activeDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                seDoc = GetDocumentFromFile(seApp, seFile, OpenModeEnum.LoadHiddenIfMissing, out bOpenDocInvisible);
                sheetInfoList = GetSheetInfoByDoc(SolidEdgeUtil.AsDraftDocument(seDoc), background);

                if (bOpenDocInvisible)
                    seDoc.Close(false);

                return sheetInfoList;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (activeDoc != null && bOpenDocInvisible)
                {
                    activeDoc.Activate();
                }

                if (seDoc != null)
                {
                    Marshal.ReleaseComObject(seDoc);
                }
            }
        }

        public static List<SheetInfo> GetSheetInfoByDoc(DraftDocument dftDoc, bool background)
        {
            List<SheetInfo> All = new List<SheetInfo>();
            if (dftDoc == null)
                return All;

            // The working section is read by default, and the background section replaces it when
            // background is true, so one call returns the sheets of only one section.
            Section dftSection = dftDoc.Sections.WorkingSection;
            if (background) dftSection = dftDoc.Sections.BackgroundSection;

            foreach (SolidEdge.Draft.Interop.Sheet sheet in dftSection.Sheets)
            {
                SheetInfo sheetInfo = new SheetInfo();
                sheetInfo.Name = sheet.Name;
                sheetInfo.Size = sheet.SheetSetup.SheetSizeOption.ToString();
                // Width and height are scaled by 1000, so a sheet width of 0.297 is stored as 297.
                // View origins and ranges below are kept in the units the API returns.
                sheetInfo.Width = sheet.SheetSetup.SheetWidth * 1000;
                sheetInfo.Height = sheet.SheetSetup.SheetHeight * 1000;
                sheetInfo.IsBackground = background;
                sheetInfo.Views = GetViewInfoByDoc(sheet);

                All.Add(sheetInfo);
            }
            return All;
        }

        public static List<ViewInfo> GetViewInfoByDoc(SolidEdge.Draft.Interop.Sheet sheet)
        {
            List<ViewInfo> viewInfoList = new List<ViewInfo>();

            // A null sheet, a null views collection or zero views returns an empty list.
            if (sheet == null || sheet.DrawingViews == null || sheet.DrawingViews.Count == 0)
                return viewInfoList;

            foreach (DrawingView view in sheet.DrawingViews)
            {
                ViewInfo viewInfo = new ViewInfo();
                // The view name is read through the indexed default property with Type.Missing as
                // its optional argument.
                viewInfo.Name = view[Type.Missing];
                viewInfo.UIName = view.Description;

                double cX, cY;
                view.GetOrigin(out cX, out cY);
                viewInfo.OrigX = cX;
                viewInfo.OrigY = cY;

                double minX, minY, maxX, maxY;
                // Range gives the view's bounding box as minimum and maximum X and Y, stored
                // alongside the origin.
                view.Range(out minX, out minY, out maxX, out maxY);
                viewInfo.Min_X = minX;
                viewInfo.Min_Y = minY;
                viewInfo.Max_X = maxX;
                viewInfo.Max_Y = maxY;

                viewInfo.ViewType = view.ViewType.ToString();
                viewInfo.IsUpToDate = view.IsUpToDate;

                viewInfo.Scale = view.ScaleFactor;

                viewInfoList.Add(viewInfo);
            }
            return viewInfoList;
        }

        #endregion

        /// <summary>
        /// Deletes relations by always taking the first item, because Item is 1-based and the
        /// remaining relations move up after each delete. The counter caps the loop at 20 passes,
        /// so it ends even if a Delete does not shrink the count. With 25 relations, five are left.
        /// </summary>
        public static void DeleteRelations3D(Relations3d rels3d)
        {
            int count = 20;
            while (rels3d.Count > 0 && count > 0)
            {
                object rel = rels3d.Item(1);
                // Delete is called through late binding, so any relation object that exposes a
                // Delete method works without a cast to a specific relation type.
                rel.GetType().InvokeMember("Delete", BindingFlags.InvokeMethod, null, rel, null);
                count--;
            }
        }

        #region Document & Occurrence

        /// <summary>
        /// A plain Occurrence is treated as the top of the chain and returns null. A SubOccurrence
        /// returns its parent if that parent is a SubOccurrence or an Occurrence, and any other
        /// object gives null.
        /// </summary>
        public static object GetParentOccOrSubOcc(object occ)
        {
            if (occ == null) return null;


            if (occ is Occurrence)
            {
                return null;
            }
            else if (occ is SubOccurrence)
            {
                SubOccurrence sub = (SubOccurrence)occ;

                SubOccurrence parentSubOcc = sub.Parent as SubOccurrence;
                if (parentSubOcc != null)
                    return parentSubOcc;

                Occurrence prnOcc = sub.Parent as Occurrence;
                if (prnOcc != null)
                    return prnOcc;
                return null;
            }
            return null;
        }

        /// <summary>
        /// Both occurrence kinds map to their TopLevelDocument, an AssemblyDocument is returned as
        /// it is, and any other object, including null, gives null.
        /// </summary>
        public static AssemblyDocument GetTopAssemblyFromOcc(object occ)
        {
            if (occ is Occurrence)
            {
                return AsOccurrence(occ).TopLevelDocument as AssemblyDocument;
            }
            else if (occ is SubOccurrence)
            {
                return AsSubOccurrence(occ).TopLevelDocument;
            }
            else if (occ is AssemblyDocument)
            {
                return occ as AssemblyDocument;
            }
            return null;
        }

        /// <summary>
        /// For a plain Occurrence, the top-level document is treated as its parent assembly. For a
        /// SubOccurrence, the document of the immediate parent (a SubOccurrence or Occurrence) is
        /// used, converted with AsAssemblyDocument. The result is null if no parent is found.
        /// </summary>
        public static AssemblyDocument GetParentAssemblyFromOcc(object occ)
        {
            AssemblyDocument curprnAsmDoc = null;
            if (occ is Occurrence)
            {
                curprnAsmDoc = AsOccurrence(occ).TopLevelDocument as AssemblyDocument;
            }
            else if (occ is SubOccurrence)
            {
                object parentObj = GetParentOccOrSubOcc(occ);

                if (parentObj is SubOccurrence)
                    curprnAsmDoc = AsAssemblyDocument(AsSubOccurrence(parentObj).SubOccurrenceDocument);

                if (parentObj is Occurrence)
                    curprnAsmDoc = AsAssemblyDocument(AsOccurrence(parentObj).OccurrenceDocument);
            }
            else if (occ is AssemblyDocument)
            {
                return occ as AssemblyDocument;
            }
            return curprnAsmDoc;
        }


        /// <summary>
        /// Turns either occurrence kind into an Occurrence, using the SubOccurrence's own
        /// ThisAsOccurrence property. Any other object gives null.
        /// </summary>
        public static Occurrence ThisAsOccurrence(object occ)
        {
            if (occ == null) return null;

            if (IsOccurrence(occ)) return AsOccurrence(occ);
            
            if (IsSubOccurrence(occ)) return AsSubOccurrence(occ).ThisAsOccurrence;

            return null;
        }

        public static Reference CreateReference(SubOccurrence subOcc)
        {
            Reference objReference = null;
            // The innermost object wrapped is the sub-occurrence's own occurrence interface, and
            // the parent walk starts one level above it.
            object objSubInterface = subOcc.ThisAsOccurrence;
            object subParent = GetParentOccOrSubOcc(subOcc);

            // This builds the chain from the inside outward. The top-level document of each parent
            // occurrence creates a reference that wraps the one made on the previous pass. The loop
            // runs at least once, so subOcc must have a parent. If there is none, ThisAsOccurrence
            // returns null and the next line throws.
            do
            {
                Occurrence objOccurrence = ThisAsOccurrence(subParent);

                AssemblyDocument objAssemblyDocument = AsAssemblyDocument(objOccurrence.TopLevelDocument);
                objReference = (Reference)objAssemblyDocument.CreateReference(objOccurrence, objSubInterface);

                // The loop stops once the parent becomes a plain Occurrence, because
                // GetParentOccOrSubOcc returns null for one. So the final reference is made for the
                // outermost occurrence within the top-level document.
                subParent = GetParentOccOrSubOcc(subParent);
                objSubInterface = objReference;

            } while (subParent != null);

            return objReference;
        }

        /// <summary>
        /// Use SE feature of forcing mate, which will not caused csys mate problem.
        /// not very type safe because of the obj param. We might change to Prototye Pattern later.
        /// </summary>
        /// <param name="oOcc"></param>
        /// <param name="oSubOcc"></param>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static Reference CreateReferenceCSys(Occurrence oOcc, SubOccurrence oSubOcc, object obj)
        {
            object refRtObj = obj; // should null for the first CSys
            object objParent = null;

            string curOccName = string.Empty;

            // When only a SubOccurrence is given, its occurrence interface is used. If both
            // arguments are null, ArgumentNullException is thrown before any reference is built.
            if (oOcc == null && oSubOcc != null)
                oOcc = oSubOcc.ThisAsOccurrence;

            if (oOcc == null) throw new ArgumentNullException("CreateReferenceCSys: Occurrence parameter cannot be null.");

            try
            {
                // Each pass creates a reference in oOcc's top-level document that wraps the
                // previous result, then moves up to the parent. For a sub-occurrence S2 under S1
                // under Occurrence O, pass one wraps obj at S2 and pass two wraps that at S1. Pass
                // three wraps it at O, where oSubOcc is null, so the loop ends. A plain Occurrence
                // alone gives a single pass.
                do
                {
                    curOccName = oOcc.Name;

                    refRtObj = oOcc.TopLevelDocument.CreateReference(oOcc, refRtObj);

                    // The next parent is read before the current parent is released, because
                    // oSubOcc can be the same wrapper as objParent.
                    object objNextParent = oSubOcc?.Parent;
                    InteropUtility.SafeReleaseComObject(ref objParent);
                    objParent = objNextParent;

                    if (objParent != null)
                    {
                        if (objParent is SubOccurrence)
                        {
                            oSubOcc = (SubOccurrence)objParent;
                            oOcc = oSubOcc.ThisAsOccurrence;
                        }
                        else if (objParent is Occurrence)
                        {
                            oSubOcc = null;
                            oOcc = (Occurrence)objParent;
                        }
                        else
                            throw new ApplicationException("CreateReferenceCSys: Cannot understand the parent of [" + curOccName + "] part.");
                    }

                } while (objParent != null);
            }
            catch (Exception ex)
            {
                // Any failure, including an unrecognized parent type, is rethrown as an
                // ApplicationException that names the last occurrence processed and keeps the
                // original as its inner exception.
                throw new ApplicationException("CreateReferenceCSys: Cannot create a reference to [" + curOccName + "] for applying csys mate.", ex);
            }

            return (Reference)refRtObj;
        }

        #endregion

        #region Functions dealing with Occurrence
        /// <summary>
        /// Extension method that keeps only the Occurrence and SubOccurrence entries of the active
        /// select set, wrapping each in an OccurrenceInfo in selection order. A null context or an
        /// empty set gives an empty list.
        /// </summary>
        public static List<OccurrenceInfo> GetSelectedModels(this SolidEdgeContext context)
        {
            List<OccurrenceInfo> infoModels = new List<OccurrenceInfo>();

            if (context == null)
                return infoModels;

            SelectSet selectSet = context.seApp.ActiveSelectSet;

            if (selectSet == null || selectSet.Count == 0)
                return infoModels;

            foreach (object o in selectSet)
            {
                if (o is Occurrence || o is SubOccurrence)
                {
                    infoModels.Add(new OccurrenceInfo(o));
                }
            }
            return infoModels;
        }

        public static void ClearSelectSet(SolidEdgeContext context)
        {
            // The context must be non-null, because it is dereferenced here without a check.
            SelectSet selectSet = (SelectSet)context.seApp.ActiveSelectSet;

            if (selectSet == null)
                return;

            // Removes every entry, then refreshes the display so the cleared highlight shows at
            // once.
            selectSet.RemoveAll();
            selectSet.RefreshDisplay();
        }

        /// <summary>
        /// add the specified objects(should be TransientReference) to current selectset. 
        /// </summary>
        /// <param name="refObj"></param>
        /// <param name="Append"> if false, clear the select set before add refObj. if true, add refObj to existing set</param>
        public static void AddSelectSet(SolidEdgeContext context, object refObj, Boolean Append)
        {
            // A null refObj returns before anything else, so the set is left uncleared even when
            // Append is false.
            if (refObj == null) return;

            SelectSet selectSet = context.seApp.ActiveSelectSet;
            if (selectSet == null) return;

            // When Append is false, the set is cleared through ClearSelectSet, which also
            // refreshes the display before the new object is added.
            if (!Append)
                ClearSelectSet(context);

            selectSet.Add(refObj);
        }

        #endregion

    }
}
