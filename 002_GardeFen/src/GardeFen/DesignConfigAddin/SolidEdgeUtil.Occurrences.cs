/*
 * Finds and describes the occurrences of Solid Edge assemblies for the add-in: it turns
 * selections, references and pattern items into reference keys or model monikers, and locates
 * occurrences by file name or display name. Lookups walk the assembly tree depth-first: top-level
 * Occurrence objects first, then their SubOccurrences, down as many levels as recursion allows.
 * Where a SubOccurrence matches, its ThisAsOccurrence view is handed back with it, so a caller can
 * use Occurrence members on nested items too. The helpers also gather flags about an occurrence,
 * list suppressed components, collect child names and collect subassemblies, usually handing back
 * null or an empty result when the input is missing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;

using System.Windows.Forms;
using System.Diagnostics;
using System.Reflection;
using System.IO;

using GardeFen.DesignConfigAddin;

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        //convert active asm document selected to a base64 ohlm_key string
        public static List<string> GetBase64RefKeysFromSelectedModels(AssemblyDocument asm)
        {
            // Items that produce no key are skipped, so the list can be shorter than the selection
            // or empty.
            List<string> refKeys = new List<string>();
            if (asm == null) throw new ArgumentNullException("asm", "asm document cannot be null");
            string tmpKey = null;

            // A selected Occurrences collection means the top-level assembly itself is selected,
            // so it gets the fixed placeholder key instead of a computed one. Every other selected
            // item goes through GetBase64RefKeyFromItem, and any exception it throws is swallowed
            // for that item only.
            foreach (object selected in asm.SelectSet)
            {
                tmpKey = null;
                if (selected is Occurrences)
                {
                    tmpKey = "$MAINASMKEY$";
                }
                else
                {
                    //instance / member
                    try
                    {
                        tmpKey = SolidEdgeUtil.GetBase64RefKeyFromItem(selected);
                    }
                    catch (Exception ex) { }
                }
                if (tmpKey != null) refKeys.Add(tmpKey);
            }
            return refKeys;
        }
        public static string GetBase64RefKeyFromItem(object item)
        {
            // Reference and AssemblyPatternOccurrence items are first reduced to the occurrence or
            // sub-occurrence they point at. After that, SubOccurrence is tested before Occurrence.
            // An item of any other type, or one whose file is missing, yields null.
            string base64RefKey = null;
            if (item == null) return null;

            //convert reference to occ or suboc
            object obj = item;
            if (item is Reference)
            {
                Reference refObj = item as Reference;
                if (refObj != null)
                {
                    // Can come back null when the reference's path array is empty, which leaves
                    // every cast below null and the result null.
                    obj = GetOccOrSubOccFromReference(refObj);
                }
            }
            else if (item is AssemblyPatternOccurrence)
            {
                AssemblyPatternOccurrence patRef = item as AssemblyPatternOccurrence;
                if (patRef != null)
                {
                    obj = GetOccFromPattern(patRef);
                }
            }

            SubOccurrence subOcc = obj as SubOccurrence;
            if (subOcc != null)
            {
                if (subOcc != null && subOcc.FileMissing() == false)
                {
                    base64RefKey = GetBase64RefKey(subOcc);
                }
            }
            else
            {
                Occurrence occ = obj as Occurrence;
                if (occ != null && occ.FileMissing() == false)
                {
                    if (occ != null)
                    {
                        base64RefKey = GetBase64RefKey(occ);
                    }
                }
            }
            return base64RefKey;
        }
        public static SolidEdgeDocument ToSolidEdgeDocument(object docRef)
        {
            //SolidEdgeDocument is the base for AssemblyDocument or PartDocument

            if (docRef == null) return null;

            if (docRef is Occurrence)
            {
                // These are direct casts, so a document that doesn't expose SolidEdgeDocument
                // throws here. GetOccurrenceDocument uses 'as' and yields null in that case
                // instead.
                return (SolidEdgeDocument)((Occurrence)docRef).OccurrenceDocument;
            }
            else if (docRef is SubOccurrence)
            {
                return (SolidEdgeDocument)((SubOccurrence)docRef).SubOccurrenceDocument;
            }
            else if (docRef is SolidEdgeDocument)
            {
                return (SolidEdgeDocument)docRef;
            }
            else
            {
                return null;
            }
        }
        public static Occurrence GetAsOccurrence(Occurrence occ, SubOccurrence subocc)
        {
            // Exceptions from reading ThisAsOccurrence are swallowed and turn into null. When both
            // arguments are set, occ wins.
            try
            {
                if (occ != null) return occ;
                if (subocc != null) return subocc.ThisAsOccurrence;
            }
            catch
            { }
            return null;
        }
        public static Occurrence GetAsOccurrence(object occOrSubOcc)
        {
            try
            {
                if (occOrSubOcc is Occurrence) return (Occurrence)occOrSubOcc;
                if (occOrSubOcc is SubOccurrence) return ((SubOccurrence)occOrSubOcc).ThisAsOccurrence;
            }
            catch
            { }
            return null;
        }
        public static Occurrence GetAsOccurrence(SubOccurrence subOcc, bool FromParentDoc)
        {
            // With FromParentDoc false, the result is just the sub-occurrence's own Occurrence
            // view. With true, the method searches the parent's document for an entry with the
            // same name.
            if (FromParentDoc == false)
            {
                return GetAsOccurrence((object)subOcc);
            }
            else
            {
                try
                {
                    string subOccName = subOcc.Name;

                    object objParent = subOcc.Parent;
                    if (objParent != null)
                    {
                        // GetOccurrenceDocument(object) yields null unless the parent is an
                        // Occurrence or a SubOccurrence.
                        AssemblyDocument asmDoc = AsAssemblyDocument(GetOccurrenceDocument(objParent));

                        Occurrence outOcc;
                        SubOccurrence outSubOcc;
                        // Non-recursive search of the parent's document only, so only a direct
                        // child whose name or file name matches is found. Any failure along this
                        // path is caught and gives null.
                        outOcc = LocateOccurrence(asmDoc, subOccName, false, out outSubOcc);

                        return outOcc;
                    }
                }
                catch
                { }
                return null;
            }
        }
        //Subcomponent Reference --> back reference to occ or subocc
        public static SolidEdgeDocument GetOccurrenceDocument(Occurrence occ, SubOccurrence subocc)
        {
            // A non-null sub-occurrence takes priority over the occurrence.
            if (subocc != null) return subocc.SubOccurrenceDocument as SolidEdgeDocument;
            if (occ != null) return occ.OccurrenceDocument as SolidEdgeDocument;
            return null;
        }
        public static SolidEdgeDocument GetOccurrenceDocument(object occOrSubOcc)
        {
            if (occOrSubOcc is Occurrence) return GetOccurrenceDocument((Occurrence)occOrSubOcc, (SubOccurrence)null);
            if (occOrSubOcc is SubOccurrence) return GetOccurrenceDocument((Occurrence)null, (SubOccurrence)occOrSubOcc);
            return null;
        }
        public static AssemblyDocument GetParentAssembly(SubOccurrence subOcc)
        {
            // subOcc must not be null, because Parent is read without a check.
            return AsAssemblyDocument(GetOccurrenceDocument(subOcc.Parent));
        }
        public static bool IsAssembly(this Occurrence occ)
        {
            if (occ == null) return false;
            return occ.Subassembly;
        }
        public static bool IsAssembly(this SubOccurrence subocc)
        {
            if (subocc == null) return false;
            return subocc.Subassembly;
        }
        public static bool IsAssembly(SolidEdgeDocument doc)
        {
            if (doc == null) return false;
            return doc.Type == DocumentTypeConstants.igAssemblyDocument;
        }
        /// <summary>
        /// Every flag defaults to false, which is also what a null or unrecognised input reports.
        /// </summary>
        public struct OccData
        {
            public bool isAsm;
            public bool isAlt;
            public bool isInt;
            public bool isPat;
            public bool isCpy;
            public bool isFileMissing;
            public bool isFam;
        }
        public static OccData GetOccurrenceData(object occOrSubocc)
        {
            Occurrence occ = occOrSubocc as Occurrence;
            if (occ != null) return GetOccurrenceData(occ);
            SubOccurrence subocc = occOrSubocc as SubOccurrence;
            if (subocc != null) return GetOccurrenceData(subocc);
            // Neither an Occurrence nor a SubOccurrence, so an all-false OccData comes back.
            return new OccData();
        }
        public static OccData GetOccurrenceData(Occurrence occ)
        {
            OccData data = new OccData();
            if (occ != null)
            {
                data.isAsm = occ.Subassembly;
                // An adjustable part and an alternate component both count as isAlt.
                data.isAlt = occ.IsAdjustablePart || occ.IsAlternateComponent();
                data.isPat = occ.IsPatternItem;
                data.isInt = occ.IsInternalComponent;
                data.isCpy = occ.IsCopy;
                data.isFileMissing = occ.FileMissing();
                // Family membership is read only for present, non-internal components. Otherwise
                // isFam stays false.
                if (!data.isFileMissing && !occ.IsInternalComponent)
                    data.isFam = occ.IsFamilyOfAssembly || occ.IsFamilyOfParts;
            }
            return data;
        }
        public static OccData GetOccurrenceData(SubOccurrence subocc)
        {
            OccData data = new OccData();
            if (subocc != null)
            {
                // Pattern, copy, alternate and family flags are read from the Occurrence view of
                // the sub-occurrence, while the rest come from the SubOccurrence itself.
                Occurrence twin = subocc.ThisAsOccurrence;
                // A subassembly counts only when its SubOccurrences collection is also non-null.
                data.isAsm = subocc.Subassembly && subocc.SubOccurrences != null;
                data.isAlt = subocc.IsAdjustablePart || twin.IsAlternateComponent();
                data.isInt = subocc.IsInternalComponent;
                data.isPat = twin.IsPatternItem;
                data.isCpy = twin.IsCopy;
                data.isFileMissing = subocc.FileMissing();
                if (!data.isFileMissing && !subocc.IsInternalComponent)
                    data.isFam = twin.IsFamilyOfAssembly || twin.IsFamilyOfParts;
            }
            return data;
        }
        public static SolidEdgeDocument GetSuppressedDocument(AssemblyDocument asm, string subPartName, string subFileName = "")
        {
            // With the default empty subFileName, only the component name is compared.
            SuppressComponent suppComp = GetSuppressedComponent(asm, subPartName, subFileName);
            if (suppComp == null) return null;
            return suppComp.OccurrenceDocument as SolidEdgeDocument;
        }
        public static SuppressComponent GetSuppressedComponent(this AssemblyDocument asm, string subPartName, string subFileName)
        {
            // A null or empty part name returns null before any suppressed components are fetched.
            if (String.IsNullOrEmpty(subPartName)) return null;
            int count;

            //Get the full list of suppressed components...
            if (!String.IsNullOrEmpty(subFileName))
            {
                //wildcarts are PAR, PSM, and ASM
                int ex = subFileName.IndexOf("_asm");
                // Each suffix is cut only when found past index 0, and only at its first position.
                // For example "bolt_m8_par.par" loses "_par.par" to become "bolt_m8", then turns
                // into the pattern "bolt?m8.*", where '?' stands for one character.
                if (ex > 0) subFileName = subFileName.Substring(0, ex);
                ex = subFileName.IndexOf("_par");
                if (ex > 0) subFileName = subFileName.Substring(0, ex);
                ex = subFileName.IndexOf("_psm");
                if (ex > 0) subFileName = subFileName.Substring(0, ex);

                //replace Undescore for scount inwildcard search
                subFileName = subFileName.Replace("_", "?") + ".*";
            }
            // Empty placeholder needed for the out argument. The call replaces it and reports how
            // many entries to read through count.
            Array compArray = Array.CreateInstance(typeof(Object), 0);
            asm.GetSuppressedComponents(AssemblyComponentTypeConstants.seAssemblyComponentTypeAll, out count, out compArray);

            // Components are checked in the order returned. Each is tested by name first, then by
            // file-name pattern, and the first component matching either test is returned.
            for (int i = 0; i < count; i++)
            {
                SuppressComponent comp = (SuppressComponent)compArray.GetValue(i);
                if (SafeUtil.IsSameString(comp.Name, subPartName))
                {
                    return comp;
                }
                if (!String.IsNullOrEmpty(subFileName))
                {
                    string comFileName = Path.GetFileName(comp.OccurrenceFileName);
                    if (SafeUtil.IsSameStringWithWillcard(comFileName, subFileName))
                    {
                        return comp;
                    }
                }
            }
            return null;
        }
        public static SolidEdgeDocument GetDocumentFromSubPartName(AssemblyDocument asm, string subPartName)
        {
            //This does a recursive look-up on the assembly structure
            SubOccurrence subOcc;
            // Recursive search, so a nested match returns the Occurrence view of the matching
            // sub-occurrence. The direct cast below throws if that document doesn't expose
            // SolidEdgeDocument.
            Occurrence occ = LocateOccurrence(asm, subPartName, true, out subOcc);
            if (occ == null) return null;

            return (SolidEdgeDocument)occ.OccurrenceDocument;
        }
        private static object GetOccOrSubOccFromReference(Reference refObj)
        {
            object occOcSubOcc;
            int number, suboccIndex;
            Array pathArray = Array.CreateInstance(typeof(object), 0);
            // Only the path array is used. The other out values are discarded.
            refObj.GetOccurrencesInPath(out occOcSubOcc, out number, out suboccIndex, ref pathArray);

            //pick last in list
            if (pathArray.Length == 0) return null;
            // The last entry of the occurrence path is taken as the target. An empty path gives
            // null.
            return pathArray.GetValue(pathArray.Length - 1);
        }
        private static object GetOccFromPattern(AssemblyPatternOccurrence refObj)
        {
            Array pathList = Array.CreateInstance(typeof(object), 0);
            refObj.GetOccurrences(ref pathList);

            //pick last in list
            if (pathList == null || pathList.Length == 0) return null;
            return pathList.GetValue(pathList.Length - 1);
        }
        public static List<string> GetSubModels(this SolidEdgeDocument doc)
        {
            List<string> submodels = new List<string>();
            // A null document gives null, whereas the Occurrence overload gives an empty list. A
            // non-assembly document gives an empty list.
            if (doc == null) return null;

            if (doc is AssemblyDocument)
            {
                AssemblyDocument asm = doc as AssemblyDocument;

                // Top-level names come first, then suppressed reference components marked with a
                // leading "*". For example: "Base:1", "Frame:1", "*Cover:1".
                foreach (Occurrence occ in asm.Occurrences)
                {
                    submodels.Add(occ.Name);
                }

                //get the supressed list
                int count;
                Array refsArray = Array.CreateInstance(typeof(object), 0);
                asm.GetSuppressedComponents(AssemblyComponentTypeConstants.seAssemblyComponentTypeReference, out count, out refsArray);
                if (count > 0)
                {
                    for (int i = 0; i < count; i++)
                    {
                        SuppressComponent refer = (SuppressComponent)refsArray.GetValue(i);
                        submodels.Add("*" + refer.Name);
                    }
                }
            }
            return submodels;
        }
        public static List<string> GetSubModels(this Occurrence occ)
        {
            List<string> submodels = new List<string>();
            if (occ == null) return submodels;
            // Only the direct children of a subassembly are listed. Parts and null give an empty
            // list.
            if (!occ.Subassembly) return submodels;

            foreach (SubOccurrence subocc in occ.SubOccurrences)
            {
                submodels.Add(subocc.Name);
            }
            return submodels;
        }
        public static List<Occurrence> GetChildrenOccList(AssemblyDocument asmDoc)
        {
            List<Occurrence> childrenOccList = new List<SolidEdge.Assembly.Interop.Occurrence>();
            // Direct children only, with no recursion. The Occurrence overload below converts each
            // SubOccurrence through ThisAsOccurrence.
            foreach (Occurrence occ in asmDoc.Occurrences)
            {
                childrenOccList.Add(occ);
            }
            return childrenOccList;
        }
        public static List<Occurrence> GetChildrenOccList(Occurrence occ)
        {
            List<Occurrence> childrenOccList = new List<SolidEdge.Assembly.Interop.Occurrence>();
            foreach (SubOccurrence occ2 in occ.SubOccurrences)
            {
                childrenOccList.Add(occ2.ThisAsOccurrence);
            }
            return childrenOccList;
        }
        public static List<SubOccurrence> GetChildrenSubOccList(Occurrence occ)
        {
            List<SubOccurrence> childrenSubOccList = new List<SolidEdge.Assembly.Interop.SubOccurrence>();
            foreach (SubOccurrence occ2 in occ.SubOccurrences)
            {
                childrenSubOccList.Add(occ2);
            }
            return childrenSubOccList;
        }
        public static object LocateOccOrSubOcc(AssemblyDocument asmDoc, string partRef, bool recurse)
        {
            Occurrence occ;
            SubOccurrence subocc;
            if (LocateOccurrence(asmDoc, partRef, recurse, out occ, out subocc))
            {
                // A nested match returns the SubOccurrence and a top-level match returns the
                // Occurrence, so callers receive either type.
                if (subocc != null) return subocc;
                if (occ != null) return occ;
            }
            return null;
        }
        public static Occurrence LocateOccurrence(this AssemblyDocument asmDoc, string partRef, bool recurse, out SubOccurrence outSubOcc)
        {
            outSubOcc = null;
            Occurrence occ;
            if (LocateOccurrence(asmDoc, partRef, recurse, out occ, out outSubOcc))
            {
                return occ;
            }
            return null;
        }
        public static bool LocateOccurrence(this AssemblyDocument asmDoc, string partRef, bool recurse, out Occurrence outOcc, out SubOccurrence outSubOcc)
        {
            // A reference written as "{M:Bracket:1}" is reduced to "Bracket:1". TrimEnd removes
            // every trailing '}'. partRef must not be null, since StartsWith is called before any
            // other check.
            if (partRef.StartsWith("{M:"))
            {
                partRef = partRef.Substring(3);
                partRef = partRef.TrimEnd("}".ToCharArray());
            }

            outOcc = null;
            outSubOcc = null;
            // Family names are stripped from both sides before file names are compared, but the
            // name match below uses the unstripped reference.
            string strippedPartRef = PathUtil.StripFamilyName(partRef);

            if (asmDoc == null) return false;
            // Depth-first search: each top-level occurrence is tested before its subtree is
            // searched, and the first match anywhere ends the search with true.
            foreach (Occurrence occ in asmDoc.Occurrences)
            {
                string occFileName = GetOccurrenceFileName(occ);
                occFileName = PathUtil.StripFamilyName(occFileName);

                if (PathUtil.IsSameFileName(occFileName, strippedPartRef)
                    || OccurrenceNameMatch(occ, partRef))
                {
                    outOcc = occ;
                    return true;
                }
                if (recurse && occ.Subassembly)
                {
                    // Failed sub-searches reset both out values to null, so a false result always
                    // leaves them null.
                    if (LocateSubOccurrence(occ, null, partRef, recurse, out outOcc, out outSubOcc)) return true;
                }
            }
            return false;
        }
        private static bool LocateSubOccurrence(Occurrence asmOcc, SubOccurrence asmSubOcc, string partRef, bool recurse, out Occurrence outOcc, out SubOccurrence outSubOcc)
        {
            outOcc = null;
            outSubOcc = null;

            string strippedPartRef = PathUtil.StripFamilyName(partRef);

            // When a SubOccurrence is supplied, its children are searched. Otherwise the
            // Occurrence's children are searched. Recursive calls pass both, and the SubOccurrence
            // is the one used.
            SubOccurrences subOccs = asmSubOcc != null ? asmSubOcc.SubOccurrences : asmOcc.SubOccurrences;
            if (subOccs == null) return false;
            foreach (SubOccurrence subocc in subOccs)
            {
                string occFileName = subocc.SubOccurrenceFileName;
                occFileName = PathUtil.StripFamilyName(occFileName);

                if (PathUtil.IsSameFileName(occFileName, strippedPartRef)
                    || OccurrenceNameMatch(subocc, partRef))
                {
                    // Both outputs are set for a nested match: the SubOccurrence and its
                    // Occurrence view.
                    outOcc = subocc.ThisAsOccurrence;
                    outSubOcc = subocc;
                    return true;
                }
                if (recurse && subocc.Subassembly)
                {
                    if (LocateSubOccurrence(subocc.ThisAsOccurrence, subocc, partRef, recurse, out outOcc, out outSubOcc)) return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Collects every match instead of stopping at the first.
        /// </summary>
        public static List<object> LocateOccurrencies(AssemblyDocument asmDoc, string partRef, bool recurse, string filter)
        {
            //filter could be "SHT" or "STR"

            List<object> outList = new List<object>();
            if (asmDoc == null) return outList;

            foreach (Occurrence occ in asmDoc.Occurrences)
            {
                string occFileName = GetOccurrenceFileName(occ);
                // At the top level the file name is compared without stripping family names,
                // unlike the nested levels below.
                if (PathUtil.IsSameFileName(occFileName, partRef)
                    || OccurrenceNameMatch(occ, partRef))
                {
                    // A match that passes the filter is added and its subtree is not searched. A
                    // match that fails the filter is still searched below like any other
                    // subassembly.
                    if (OccurrenceFilterMatch(occ, filter))
                    {
                        outList.Add(occ);
                        continue;
                    }
                }
                if (recurse && occ.Subassembly)
                {
                    // Results are appended in depth-first order, each subtree right after its own
                    // level has been checked.
                    outList.AddRange(LocateSubOccurrencies(occ, null, partRef, recurse, filter));
                }
            }
            return outList;
        }
        private static List<object> LocateSubOccurrencies(Occurrence asmOcc, SubOccurrence asmSubOcc, string partRef, bool recurse, string filter)
        {
            List<object> outList = new List<object>();
            string strippedPartRef = PathUtil.StripFamilyName(partRef);
            SubOccurrences subOccs = asmSubOcc != null ? asmSubOcc.SubOccurrences : asmOcc.SubOccurrences;
            if (subOccs == null) return outList;
            foreach (SubOccurrence subocc in subOccs)
            {
                string occFileName = subocc.SubOccurrenceFileName;
                occFileName = PathUtil.StripFamilyName(occFileName);

                if (PathUtil.IsSameFileName(occFileName, strippedPartRef)
                    || OccurrenceNameMatch(subocc, partRef))
                {
                    if (OccurrenceFilterMatch(subocc, filter))
                    {
                        outList.Add(subocc);
                        continue;
                    }
                }
                if (recurse && subocc.Subassembly)
                {
                    outList.AddRange(LocateSubOccurrencies(subocc.ThisAsOccurrence, subocc, partRef, recurse, filter));
                }
            }
            return outList;
        }
        public static List<OccurrenceInfo> GetSubAssemblies(this AssemblyDocument asmDoc, string mustHaveProp)
        {
            //when mustHaveProp  is empty, or specifed and the doc has it  ....
            //return a list of subassembly names only (same logic as list they are above here)

            List<OccurrenceInfo> subAssemblies = new List<OccurrenceInfo>();
            if (asmDoc == null) return subAssemblies;

            foreach (Occurrence occ in asmDoc.Occurrences)
            {
                // A subassembly that fails the property test is skipped along with its whole
                // subtree, because the recursive call is never reached.
                if (!occ.Subassembly) continue;

                if (!String.IsNullOrEmpty(mustHaveProp) && !HasCustomProperty(occ, mustHaveProp))
                {
                    continue;
                }
                // Pre-order list: each subassembly comes before its descendants. For example,
                // top-level A containing subassembly B gives [A, B].
                subAssemblies.Add(new OccurrenceInfo(occ));
                subAssemblies.AddRange(GetSubAssemblies(occ, mustHaveProp));
            }
            return subAssemblies;
        }
        public static List<OccurrenceInfo> GetSubAssemblies(this Occurrence occ, string mustHaveProp)
        {
            //when mustHaveProp  is empty, or specifed and the doc has it  ....
            //return a list of subassembly names only (same logic as list they are above here)

            List<OccurrenceInfo> subAssemblies = new List<OccurrenceInfo>();
            if (occ == null) return subAssemblies;

            SubOccurrences subOccs = occ.SubOccurrences;
            if (subOccs == null) return subAssemblies;

            foreach (SubOccurrence subocc in subOccs)
            {
                if (!subocc.Subassembly) continue;

                if (!String.IsNullOrEmpty(mustHaveProp) && !HasCustomProperty(subocc.ThisAsOccurrence, mustHaveProp))
                {
                    continue;
                }
                subAssemblies.Add(new OccurrenceInfo(subocc));
                subAssemblies.AddRange(GetSubAssemblies(subocc.ThisAsOccurrence, mustHaveProp));
            }
            return subAssemblies;
        }
        /// <summary>
        /// Checks only the top-level occurrences and does not recurse.
        /// </summary>
        public static bool HasSubAssemblies(AssemblyDocument asmDoc)
        {
            if (asmDoc == null) return false;
            foreach (Occurrence occ in asmDoc.Occurrences)
            {
                if (occ.Subassembly) return true;
            }
            return false;
        }

        //Model Monikers
        public static string GetModelMoniker(SolidEdgeContext context, object objModel, bool IncludeParent)
        {
            string outModelName;
            // Any exception, including one from a null context, is logged and turns into an empty
            // string.
            try
            {
                AssemblyDocument asmDoc = context.asmDoc;
                string typeName = ObjectExtensions.TypeName(objModel);
                if (objModel is Occurrence)
                {
                    outModelName = GetModelMoniker((Occurrence)objModel, IncludeParent);
                }
                else if (objModel is Reference)
                {
                    // A reference is resolved to the last entry of its occurrence path, and the
                    // moniker is built for that entry's type. An unresolvable path gives an empty
                    // string.
                    object occOrSubOcc = GetOccOrSubOccFromReference((Reference)objModel);
                    if (occOrSubOcc is Occurrence)
                    {
                        outModelName = GetModelMoniker((Occurrence)occOrSubOcc, IncludeParent);
                    }
                    else if (occOrSubOcc is SubOccurrence)
                    {
                        outModelName = GetModelMoniker((SubOccurrence)occOrSubOcc, IncludeParent);
                    }
                    else
                    {
                        outModelName = string.Empty;
                    }
                }
                else
                {
                    // Unsupported objects come back as a marker holding their type name, for
                    // example "{UNK:Feature}".
                    outModelName = "{UNK:" + typeName + "}";
                }

            }
            catch (Exception e)
            {
                SystemUtil.Debug(e.Message);
                outModelName = string.Empty;
            }

            return outModelName;
        }
        public static string GetModelMoniker(Occurrence occ, bool IncludeParent)
        {
            if (occ == null) return string.Empty;

            string outModelName;
            string occName = occ.Name;
            string parentName = string.Empty;
            if (IncludeParent)
            {
                object objParent = occ.Parent;
                // The parent name is found only when the occurrence sits in an Occurrences
                // collection whose own Parent is an Occurrence. Otherwise the bare name is
                // returned.
                if (objParent is Occurrences)
                {
                    //get occurrence for occurrences ie usually ref key path is prepended
                    object myObj = GetProperty_LateBinding(objParent, "Parent");
                    if (myObj is Occurrence)
                    {
                        parentName = GetProperty_LateBinding(myObj, "Name", "");
                    }
                }
            }
            // For example, parent "SubAsm:1" and name "Bolt:2" give "SubAsm:1/Bolt:2". Only one
            // parent level is ever added.
            outModelName = string.IsNullOrEmpty(parentName) ? occName : parentName + "/" + occName;
            return outModelName;
        }
        public static string GetModelMoniker(SubOccurrence subocc, bool IncludeParent)
        {
            if (subocc == null) return string.Empty;

            string outModelName;
            string occName = subocc.Name;
            string parentName = string.Empty;
            if (IncludeParent)
            {
                object objParent = subocc.Parent;
                // The parent name is read through late binding for both an Occurrence parent and a
                // SubOccurrence parent. Any other parent leaves the bare name.
                if (objParent is Occurrence)
                {
                    parentName = GetProperty_LateBinding(objParent, "Name", "");
                }
                else if (objParent is SubOccurrence)
                {
                    parentName = GetProperty_LateBinding(objParent, "Name", "");
                }
            }
            outModelName = string.IsNullOrEmpty(parentName) ? occName : parentName + "/" + occName;
            return outModelName;
        }
        public static bool OccurrenceNameMatch(Occurrence occ, string name)
        {
            string occName = occ.Name;
            // occ and name must not be null, since both are used without checks. The plain name is
            // tried first.
            if (SafeUtil.IsSameString(occName, name, true)) return true;
            // Only names containing "/" are compared against the "Parent/Name" moniker, so a full
            // path of more than two levels never matches through this branch.
            if (name.Contains("/"))
            {
                //part names displayed as ParentName/PartName
                //if you use treeview context menu, then this is used
                occName = GetModelMoniker(occ, true);
                if (SafeUtil.IsSameString(occName, name, true)) return true;
            }
            return false;
        }
    }
}
