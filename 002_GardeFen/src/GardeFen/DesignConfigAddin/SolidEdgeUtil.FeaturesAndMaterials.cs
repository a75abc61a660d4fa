using GardeFen.VisualBasic.Utility;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.Part.Interop;
using SolidEdge.PropAuto.Interop;
using PropertySets = SolidEdge.PropAuto.Interop.PropertySets;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        // ------------
        // VARIABLES
        // ------------

        /// <summary>
        /// Check if variable exists in generic doc
        /// </summary>
        /// <param name="source">Can be an Assembly or Part document object</param>
        /// <param name="varItem">Variable/Parameter item (not a Configuration variable/parameter)</param>
        /// <returns>True if variable exists, or false otherwise</returns>
        public static bool VariableExist(object source, VariableItem varItem)
        {
            // An occurrence is replaced by its document before the type test; a nested weldment
            // sub-occurrence is unwrapped the same way. Any other object yields false.
            if (source is Occurrence occ) source = occ.OccurrenceDocument; // Occurrence in assembly
            if (source is SubOccurrence subOcc) source = subOcc.SubOccurrenceDocument; // Occurrence in a weldment structural member
            if (source is SolidEdgeDocument doc)
            {
                Variables variables = doc.Variables;
                try
                {
                    // Translate may throw for an unknown name, so both a null result and an
                    // exception count as "does not exist".
                    return variables?.Translate(varItem.Name) != null;
                }
                catch
                {
                    return false;
                }
            }
            return false;
        }

        // ------------
        // PARAMETERS
        // ------------

        /// <summary>
        /// Get FOA members for a generic doc
        /// </summary>
        /// <param name="genericDoc">Occurrence object or AssemblyDocument object</param>
        /// <returns></returns>
        public static List<string> GetFOAMembers(object genericDoc)
        {
            // Null input returns null, while an unsupported type throws, so callers can tell a
            // missing document from a wrong argument.
            if (genericDoc is null) return null;

            switch (genericDoc)
            {
                case Occurrence occ:
                    return GetFOAMembers(occ);

                case AssemblyDocument asm:
                    return GetFOAMembers(asm);

                default:
                    throw new ArgumentException("GetFOAMembers: Invalid genericdoc passed.");
            }
        }

        /// <summary>
        /// Get loaded FOA members for loaded occurrence
        /// </summary>
        /// <param name="occ"></param>
        /// <returns></returns>
        public static List<string> GetFOAMembers(Occurrence occ)
        {
            var list = new List<string>();
            if (occ == null) return null;
            // A non-family occurrence returns an empty list, whereas a null occurrence returns
            // null.
            if (!occ.IsFamilyOfAssembly) return list;
            var asm = (AssemblyDocument)occ.OccurrenceDocument;
            return GetFOAMembers(asm);
        }

        /// <summary>
        /// Get FOA members for loaded AssemblyDocument.
        /// SolidEdge usually loads the configdata.cfg file when you open a doc v223,
        /// but if the doc has not been activated yet then GetFOAMembersByFile should be called.
        /// </summary>
        /// <param name="asm">Active assembly document</param>
        /// <returns></returns>
        public static List<string> GetFOAMembers(AssemblyDocument asm)
        {
            var list = new List<string>();
            if (asm == null) return null;
            // Alternate-position assemblies are excluded, so only true family-of-assembly
            // documents report members; anything else gives an empty list, never null.
            if (!asm.IsFileFamilyByDocument || asm.IsFileAlternatePositionByDocument) return list;

            // Get FOA members from loaded active doc
            var familyMembers = asm.AssemblyFamilyMembers;
            foreach (AssemblyFamilyMember member in familyMembers)
            {
                list.Add(member.MemberName);
                // Each member and then the collection are released right after use so the COM
                // references are not held until garbage collection.
                Marshal.ReleaseComObject(member);
            }
            Marshal.ReleaseComObject(familyMembers);

            // Get FOA members not loaded
            if (list.Count == 0)
            {
                list = GetFOAMembersByFile(asm.FullName);
            }

            return list;
        }

        /// <summary>
        /// Get loaded FOA members for a specified FOA assembly file
        /// </summary>
        /// <param name="asmFile"></param>
        /// <returns></returns>
        public static List<string> GetFOAMembersByFile(string asmFile)
        {
            var list = new List<string>();
            // The path is cleaned before the existence check; a path that still does not exist
            // returns an empty list, not null.
            string filename = StripModelFromFilename(asmFile.StripNonPrintableCharacters());
            if (!System.IO.File.Exists(filename)) return list;

            var psets = new PropertySets();
            int membercount;
            Array memberArray = Array.CreateInstance(typeof(string), 0);
            try
            {
                psets.GetFamilyOfAssemblyMemberNames(filename, out membercount, out memberArray);

                if (membercount > 0)
                {
                    // The member array from this call is read from index 1 up to membercount
                    // inclusive, so it is treated as 1-based; for a count of 3 the indexes read
                    // are 1, 2 and 3.
                    for (int i = 1; i <= membercount; i++)
                    {
                        list.Add((string)memberArray.GetValue(i));
                    }
                }

                return list;
            }
            finally
            {
                psets = null;
            }
        }

        /// <summary>
        /// Get the active FOA member for loaded occurrence
        /// </summary>
        /// <param name="occ"></param>
        /// <returns></returns>
        public static string GetFOAMemberActive(object genericDoc)
        {
            if (genericDoc is null) return null;

            switch (genericDoc)
            {
                case Occurrence occ:
                    return GetFOAMemberActive(occ);

                case AssemblyDocument asm:
                    return GetFOAMemberActive(asm);

                default:
                    throw new ArgumentException("GetFOAMemberActive: Invalid genericdoc passed.");
            }
        }

        /// <summary>
        /// Get the active FOA member for loaded occurrence
        /// </summary>
        /// <param name="occ"></param>
        /// <returns></returns>
        public static string GetFOAMemberActive(Occurrence occ)
        {
            if (occ == null) return null;
            if (!occ.IsFamilyOfAssembly) return null;
            var asm = (AssemblyDocument)occ.OccurrenceDocument;
            return GetFOAMemberActive(asm);
        }

        /// <summary>
        /// Get the active FOA member for loaded AssemblyDocument
        /// </summary>
        /// <param name="asm"></param>
        /// <returns></returns>
        public static string GetFOAMemberActive(AssemblyDocument asm)
        {
            if (asm == null) return null;
            // The active member is taken as the part of the document name after the "!" separator.
            return asm.Name.SubStringFromChar("!");
        }

        /// <summary>
        /// Get occ alternates for the filepath
        /// </summary>
        /// <param name="occ">Occurrence</param>
        /// <param name="fileNamesOnly">If true the filenames are returned, otherwise the filepaths are returned</param>
        /// <returns>List of filepaths</returns>
        public static List<string> GetAlternates(Occurrence occ, bool fileNamesOnly)
        {
            if (occ == null) return null;
            var list = new List<string>();

            int altCount = 0;
            Array altFilenames = Array.CreateInstance(typeof(string), 0);
            try
            {
                // A failure here is swallowed and leaves altCount at 0, so an occurrence without
                // alternates gives an empty list rather than an exception.
                occ.GetAllAlternateComponents(out altCount, out altFilenames);
            }
            catch (Exception) { }

            if (altCount > 0)
            {
                // Unlike the family member array, the alternate filenames are read 0-based, from 0
                // to altCount - 1.
                for (int i = 0; i <= altCount - 1; i++)
                {
                    list.Add((string)altFilenames.GetValue(i));
                }
            }

            if (fileNamesOnly)
            {
                for (int i = 0; i <= list.Count - 1; i++)
                {
                    list[i] = System.IO.Path.GetFileName(list[i]);
                }
            }

            return list;
        }

        /// <summary>
        /// Get Copy Parts from a generic doc
        /// </summary>
        /// <param name="doc"></param>
        /// <returns>Dictionary of Copy Part Name, FilePath</returns>
        public static Dictionary<string, string> GetCopyParts(SolidEdgeDocument doc)
        {
            var list = new Dictionary<string, string>();
            if (doc == null) return null;

            if (doc is AssemblyDocument asmDoc) // Assemblies
            {
                var copyParts = asmDoc.AssemblyCopies; // <-- Get copy parts from assembly doc
                if (copyParts != null && copyParts.CountEx > 0)
                {
                    // The assembly copies collection is indexed from 1 to CountEx inclusive.
                    // Dictionary.Add throws if two copies share a name.
                    for (int i = 1; i <= copyParts.CountEx; i++)
                    {
                        var part = copyParts.Item(i);
                        list.Add(part.Name, part.SourceFilename);
                    }
                }
                return list;
            }
            else // Parts
            {
                // Parts read copied parts from their first model; a part with no model or no
                // copied parts gives an empty dictionary.
                var model = GetFirstModel(doc);
                if (model?.CopiedParts != null)
                {
                    var copyParts = model.CopiedParts;
                    if (copyParts.Count > 0)
                    {
                        foreach (CopiedPart part in copyParts)
                        {
                            list.Add(part.Name, part.FileName);
                        }
                    }
                }
                return list;
            }
        }

        // ------------
        // FEATURES
        // ------------

        /// <summary>
        /// Search for a SolidEdge feature in doc by system name and return a FeatureInfo
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="featname">The system name of the feature</param>
        /// <returns>FeatureInfo</returns>
        public static FeatureInfo FindFeature(object genericDoc, string featname)
        {
            var list = GetFeatures(genericDoc, E_FeatureSelectorType.All);
            // Matching is exact and case-sensitive on the system name; the first match wins, and
            // null is returned when there is none.
            return list.FirstOrDefault(feat => feat.SystemName == featname);
        }

        /// <summary>
        /// Get Features from generic doc. Always need this method for parts just in case the
        /// user switched from v2022 part to Extended Design environment
        /// </summary>
        /// <param name="genericDoc">Generic document, an Occurrence or a SolidEdgeDocument</param>
        /// <param name="sel">Type of features to return</param>
        /// <returns>List of FeatureInfo</returns>
        public static List<FeatureInfo> GetFeatures(object genericDoc, E_FeatureSelectorType sel)
        {
            if (genericDoc is null) return null;

            switch (genericDoc)
            {
                case Occurrence occ:
                    // Internal components return an empty list instead of opening their document.
                    if (occ.IsInternalComponent) return new List<FeatureInfo>(); // Per API doc, features are supported but below op fails
                    var occDoc = (SolidEdgeDocument)occ.OccurrenceDocument;
                    return GetFeatures(occDoc, sel);

                case SolidEdgeDocument doc:
                    return GetFeatures(doc, sel);

                default:
                    throw new ArgumentException("GetFeatures: Invalid genericdoc passed.");
            }
        }

        public static List<object> GetFeaturesObjs(SolidEdgeDocument doc)
        {
            var list = new List<object>();
            EdgebarFeatures eb1 = null;
            EdgebarFeatures eb2 = null;
            try
            {
                if (doc == null)
                    return null;
                // Only assembly, part and sheet metal documents are read; any other document type
                // returns an empty list.
                switch (doc.Type)
                {
                    case DocumentTypeConstants.igAssemblyDocument:
                        list = GetFeatures((AssemblyDocument)doc);
                        break;
                    case DocumentTypeConstants.igPartDocument:
                        var partDoc = (PartDocument)doc;
                        eb1 = partDoc.DesignEdgebarFeatures;
                        eb2 = partDoc.FlatPatternEdgebarFeatures;
                        // Part and sheet metal documents combine design and flat pattern edgebar
                        // features, in that order.
                        EdgebarFeatures[] eblist = new[] { eb1, eb2 };
                        list = GetFeatures(eblist);
                        break;
                    case DocumentTypeConstants.igSheetMetalDocument:
                        var smpartDoc = (SheetMetalDocument)doc;
                        eb1 = smpartDoc.DesignEdgebarFeatures;
                        eb2 = smpartDoc.FlatPatternEdgebarFeatures;
                        EdgebarFeatures[] eblist2 = new[] { eb1, eb2 };
                        list = GetFeatures(eblist2);
                        break;
                }
                return list;
            }
            finally
            {
                // The edgebar collections are released even when reading them throws.
                if (eb1 != null) Marshal.ReleaseComObject(eb1);
                if (eb2 != null) Marshal.ReleaseComObject(eb2);
            }
        }

        /// <summary>
        /// Get features for generic doc
        /// </summary>
        /// <param name="doc">Generic doc</param>
        /// <param name="sel">Feature selector enum</param>
        /// <returns></returns>
        public static List<FeatureInfo> GetFeatures(SolidEdgeDocument doc, E_FeatureSelectorType sel)
        {
            var list = new List<FeatureInfo>();
            if (doc == null)
                return null;

            var featObjects = GetFeaturesObjs(doc);
            if (featObjects != null)
            {
                list = featObjects.Select(x => GetFeatureInfo(x))
                                  .Where(y => y != null)
                                  .ToList();
            }

            // The None selector skips filtering and keeps every feature, while All keeps
            // everything through IsFeatureToSelect; any other unmatched selector value removes all
            // features.
            if (list != null && list.Any() && sel != E_FeatureSelectorType.None)
                list = list.Where(x => IsFeatureToSelect(x.IsSuppressed, sel))
                           .ToList();
            return list;
        }

        #region GetFeatureList
        /// <summary>
        /// Get features list from assembly doc
        /// </summary>
        /// <param name="asmDoc"></param>
        /// <returns></returns>
        static List<object> GetFeatures(AssemblyDocument asmDoc)
        {
            var featureList = new List<object>();
            AssemblyFeatures asmFeatures = null;
            AssemblyFeaturesExtrudedCutouts cutouts = null;
            AssemblyFeaturesExtrudedProtrusions protusions = null;
            AssemblyFeaturesHoles holes = null;
            AssemblyFeaturesMirrors mirrors = null;
            AssemblyFeaturesPatterns patterns = null;
            AssemblyFeaturesRevolvedCutouts rcutouts = null;
            AssemblyFeaturesRevolvedProtrusions rprotrusions = null;
            AssemblyFeaturesSweptProtrusions sprotrusions = null;
            try
            {
                if (asmDoc == null)
                    return null;

                // Model features are always collected first; the extra assembly feature
                // collections are only added when AssemblyFeatures can be obtained.
                var features = asmDoc.AssemblyModel.Features;
                foreach (object feat in features)
                {
                    featureList.Add(feat);
                }

                try
                {
                    // An exception here is swallowed, leaving asmFeatures null, so an assembly
                    // that cannot provide them still returns its model features.
                    asmFeatures = asmDoc.AssemblyFeatures; // <~~ The assembly must be activated via Occurrence to access AssemblyFeatures
                }
                catch { }

                if (asmFeatures != null)
                {
                    cutouts = asmFeatures.AssemblyFeaturesExtrudedCutouts;
                    if (cutouts.Count > 0)
                    {
                        foreach (AssemblyFeaturesExtrudedCutout feat in cutouts)
                        {
                            featureList.Add(feat);
                        }
                    }

                    protusions = asmFeatures.ExtrudedProtrusions;
                    if (protusions.Count > 0)
                    {
                        foreach (AssemblyFeaturesExtrudedProtrusion feat in protusions)
                        {
                            featureList.Add(feat);
                        }
                    }

                    holes = asmFeatures.AssemblyFeaturesHoles;
                    if (holes.Count > 0)
                    {
                        foreach (AssemblyFeaturesHole feat in holes)
                        {
                            featureList.Add(feat);
                        }
                    }

                    mirrors = asmFeatures.AssemblyFeaturesMirrors;
                    if (mirrors.Count > 0)
                    {
                        foreach (AssemblyFeaturesMirror feat in mirrors)
                        {
                            featureList.Add(feat);
                        }
                    }

                    patterns = asmFeatures.AssemblyFeaturesPatterns;
                    if (patterns.Count > 0)
                    {
                        foreach (AssemblyFeaturesPattern feat in patterns)
                        {
                            featureList.Add(feat);
                        }
                    }

                    rcutouts = asmFeatures.AssemblyFeaturesRevolvedCutouts;
                    if (rcutouts.Count > 0)
                    {
                        foreach (AssemblyFeaturesRevolvedCutout feat in rcutouts)
                        {
                            featureList.Add(feat);
                        }
                    }

                    rprotrusions = asmFeatures.RevolvedProtrusions;
                    if (rprotrusions.Count > 0)
                    {
                        foreach (AssemblyFeaturesRevolvedProtrusion feat in rprotrusions)
                        {
                            featureList.Add(feat);
                        }
                    }

                    sprotrusions = asmFeatures.AssemblyFeaturesSweptProtrusions;
                    if (sprotrusions.Count > 0)
                    {
                        foreach (AssemblyFeaturesSweptProtrusion feat in sprotrusions)
                        {
                            featureList.Add(feat);
                        }
                    }
                }
                return featureList;
            }
            finally
            {
                // Every collection that was obtained is released here, whether or not the
                // collection loop completed.
                if (cutouts != null) Marshal.ReleaseComObject(cutouts);
                if (protusions != null) Marshal.ReleaseComObject(protusions);
                if (holes != null) Marshal.ReleaseComObject(holes);
                if (mirrors != null) Marshal.ReleaseComObject(mirrors);
                if (patterns != null) Marshal.ReleaseComObject(patterns);
                if (rcutouts != null) Marshal.ReleaseComObject(rcutouts);
                if (rprotrusions != null) Marshal.ReleaseComObject(rprotrusions);
                if (sprotrusions != null) Marshal.ReleaseComObject(sprotrusions);
                if (asmFeatures != null) Marshal.ReleaseComObject(asmFeatures);
            }
        }

        /// <summary>
        /// Get features from edgebar features list
        /// </summary>
        /// <param name="edgebarFeaturesList"></param>
        /// <returns></returns>
        static List<object> GetFeatures(IEnumerable<EdgebarFeatures> edgebarFeaturesList)
        {
            var list = new List<object>();
            try
            {
                if (edgebarFeaturesList == null)
                    return null;

                foreach (EdgebarFeatures eb in edgebarFeaturesList)
                {
                    // Null or empty edgebar collections are skipped so they add nothing to the
                    // combined list.
                    if (eb != null && eb.Count > 0)
                    {
                        var featList = GetFeatures(eb);
                        if (featList != null && featList.Any())
                            list.AddRange(featList);
                    }
                }
                return list;
            }
            finally { }
        }

        /// <summary>
        /// Get features from edgebar features
        /// </summary>
        /// <param name="edgebarFeatures"></param>
        /// <returns></returns>
        static List<object> GetFeatures(EdgebarFeatures edgebarFeatures)
        {
            var list = new List<object>();
            if (edgebarFeatures == null) return list;
            foreach (object obj in edgebarFeatures)
            {
                list.Add(obj);
            }
            return list;
        }

        /// <summary>
        /// Returns a feature info given a generic feature object. If the object is
        /// not a type that is desired (like Cross section) then null is returned
        /// </summary>
        /// <param name="featObject"></param>
        /// <returns></returns>
        private static FeatureInfo GetFeatureInfo(object featObject)
        {
            if (featObject == null) return null;

            Type featureType = featObject.GetType();

            int featType = 0;
            try
            {
                // The Type property is read by late binding because the list mixes many unrelated
                // COM feature interfaces; an object without a readable Type is dropped rather than
                // failing the whole list.
                featType = (int)featureType.InvokeMember("Type",
                System.Reflection.BindingFlags.GetProperty,
                null, featObject, null);
            }
            catch
            {
                return null;
            }

            // Skip unwanted feature types
            switch (featType)
            {
                // These three Type values identify feature kinds that are deliberately excluded
                // from the result; any other value falls through and is kept.
                case -1489778563:
                case -1442041198:
                case 732824896:
                    return null;
                default:
                    break;
            }

            // Get feature name
            string propName = null;
            string featSysName = null;
            string featDispName = null;
            bool isSuppressed = false;
            // A failure reading Name, DisplayName or Suppress is swallowed; whatever was read
            // before the failure is still used by the fallbacks below.
            try
            {
                propName = (string)featureType.InvokeMember("Name",
                System.Reflection.BindingFlags.GetProperty,
                null, featObject, null);

                try
                {
                    featSysName = (string)featureType.InvokeMember("SystemName",
                    System.Reflection.BindingFlags.GetProperty, // <-- This fails for section. I really don't know why but this property is probably override and requires invokemethod instead
                    null, featObject, null);
                }
                catch { } // <-- So many features throw exceptions here ...

                featDispName = (string)featureType.InvokeMember("DisplayName",
                System.Reflection.BindingFlags.GetProperty,
                null, featObject, null);

                // Check if feature has Suppress property
                System.Reflection.PropertyInfo methodInfo = featureType.GetProperty("Suppress");
                // Only features that expose Suppress report a state; all others are treated as
                // unsuppressed, so a Suppressed selection never returns them.
                if (methodInfo != null)
                    // Get the suppress state
                    isSuppressed = (bool)featureType.InvokeMember("Suppress",
                                   System.Reflection.BindingFlags.GetProperty,
                                   null, featObject, null);
            }
            catch { }

            // When SystemName could not be read, Name stands in for it, so the lookup key of a
            // feature is its system name if available and its Name otherwise. A feature with
            // neither is skipped.
            if (string.IsNullOrEmpty(featSysName))
                featSysName = propName;

            if (string.IsNullOrEmpty(featSysName))
                return null; // no system name for feature; skip

            // DisplayName falls back to the system name, so every returned FeatureInfo carries two
            // non-empty names.
            if (string.IsNullOrEmpty(featDispName))
                featDispName = featSysName;

            return new FeatureInfo(featSysName, featDispName, isSuppressed);
        }
        #endregion GetFeatureList

        private static bool IsFeatureToSelect(bool featureIsSuppressed, E_FeatureSelectorType sel)
        {
            bool isFeat = false;
            switch (sel)
            {
                case E_FeatureSelectorType.All:
                    isFeat = true;
                    break;
                case E_FeatureSelectorType.Suppressed:
                    isFeat = featureIsSuppressed;
                    break;
                case E_FeatureSelectorType.Unsuppressed:
                    isFeat = !featureIsSuppressed;
                    break;
                default:
                    break;
            }
            return isFeat;
        }


        // ------------
        // MATERIALS
        // ------------

        /// <summary>
        /// Check if material exists in folder
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="material"></param>
        /// <returns></returns>
        public static bool MaterialExist(SolidEdgeDocument genericDoc, string material)
        {
            var list = GetMaterials(genericDoc);
            // The material name is compared case-insensitively against every material in all
            // loaded libraries.
            return list.Contains(material, StringComparer.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// Get all loaded material libraries for a given doc type.
        /// Note that Solid Edge ignores the doc when querying for
        /// loaded material libraries
        /// </summary>
        /// <remarks>
        /// If custom library (.xmtl) files were not loaded in the application they will not be available here.
        /// </remarks>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static List<string> GetMaterials(SolidEdgeDocument doc)
        {
            var list = new List<string>();

            if (doc == null) return null;
            // The material table comes from the application, so the result depends on which
            // libraries are loaded and not on this document beyond the null check.
            MatTable matTable = doc.Application.GetMaterialTable();

            // Get mat libraries
            object matLibraries;
            int libCount;
            matTable.GetMaterialLibraryList(out matLibraries, out libCount);
            var matLibrariesList = ((object[])matLibraries).Cast<string>().ToArray();

            // Load the material list for all material libraries
            foreach (var lib in matLibrariesList)
            {
                int matcount = 0;
                object mattable = null;
                matTable.GetMaterialListFromLibrary(lib, out matcount, out mattable);
                // A library that returns no material table is skipped instead of failing the whole
                // listing.
                if (mattable == null)
                {
                    continue;
                }
                var matListArray = ((object[])mattable).Cast<string>().ToArray();
                list.AddRange(matListArray);
            }
            return list;
        }

        /// <summary>
        /// Only partial implemented
        /// </summary>
        /// <param name="seApp"></param>
        /// <param name="matSourceFile"></param>
        /// <param name="matLibraryFile"></param>
        /// <param name="ErrMsg"></param>
        /// <returns></returns>
        public static bool ImportMaterialsByFile(SolidEdge.Framework.Interop.Application seApp, string matSourceFile, string matLibraryFile, out string ErrMsg)
        {
            ErrMsg = string.Empty;

            if (!System.IO.File.Exists(matSourceFile))
            {
                ErrMsg = $"Material source file not found: {matSourceFile}";
                return false;
            }

            // Only the file name of the library is kept, so a path passed in cannot point the
            // target outside the material folder or library list.
            if (string.IsNullOrEmpty(matLibraryFile))
                matLibraryFile = System.IO.Path.GetFileName(matSourceFile);
            else
                matLibraryFile = System.IO.Path.GetFileName(matLibraryFile);

            // Check file cannot overwrite standard material files
            var ext = System.IO.Path.GetExtension(matSourceFile);
            // The source extension decides the route: .xmtl goes into a material library through
            // the material table, .mtl is copied as a file; anything else is rejected.
            var xmtl = false; // custom material library
            switch (ext.ToLower())
            {
                case ".mtl":
                    // The standard .mtl library names are refused, compared case-insensitively, so
                    // an import never replaces them.
                    switch (matLibraryFile.ToLower())
                    {
                        case "material.mtl":
                        case "material-din.mtl":
                        case "material-gost.mtl":
                            ErrMsg = "Cannot overwrite standard material files.";
                            return false;
                        default:
                            break;
                    }
                    break;
                case ".xmtl":
                    xmtl = true;
                    break;
                default:
                    ErrMsg = $"Material file must have .mtl or .xmtl file extension.";
                    return false;
            }

            // Import material
            MatTable matTable = seApp.GetMaterialTable();
            if (xmtl)
            {
                // Create the xmtl material library if not exist
                matTable.GetMaterialLibraryFileList(out object libs, out int nlibs);
                if (libs == null)
                {
                    ErrMsg = $"Material file list cannot be enumerated.";
                    return false;
                }
                var matlibList = ((object[])libs).Cast<string>().ToArray();
                var exit = false;
                foreach (var lib in matlibList)
                {
                    // The library names are compared by file name without regard to case; a
                    // missing library is created under the name without its extension before the
                    // import.
                    if (System.IO.Path.GetFileName(lib).ToLower() == matLibraryFile.ToLower())
                    {
                        exit = true;
                        break;
                    }
                }
                if (!exit)
                {
                    matTable.CreateNewMaterialLibrary(System.IO.Path.GetFileNameWithoutExtension(matLibraryFile));
                }

                // Import the material data into the material library file
                matTable.ImportMaterialDataFromFile(matSourceFile, matLibraryFile);

                return true;
            }
            else
            {
                // Copy to Solid Edge material folder
                var augfolder = GetGlobalParameter_String(seApp, ApplicationGlobalConstants.seApplicationGlobalMatTableFolder);
                // A missing or empty material folder setting fails with a message instead of
                // copying to an unknown location.
                if (string.IsNullOrEmpty(augfolder) || !System.IO.Directory.Exists(augfolder))
                {
                    ErrMsg = $"Cannot retrieve SolidEdge material folder.";
                    return false;
                }
                var destFile = System.IO.Path.Combine(augfolder, matLibraryFile);
                // An existing file of the same name in the material folder is overwritten.
                System.IO.File.Copy(matSourceFile, destFile, overwrite: true);
                return true;
            }
        }

        // ------------
        // FACE STYLES
        // ------------

        /// <summary>
        /// Determine if facestyle exists in any of the face style libraries
        /// </summary>
        /// <param name="genericDoc"></param>
        /// <param name="facestyle"></param>
        /// <returns></returns>
        public static bool FaceStyleExist(this SolidEdgeDocument genericDoc, string facestyle)
        {
            var list = GetFaceStyles(genericDoc);
            // The face style name is compared case-insensitively against all face style libraries.
            return list.Contains(facestyle, StringComparer.InvariantCultureIgnoreCase);
        }
    }
}
