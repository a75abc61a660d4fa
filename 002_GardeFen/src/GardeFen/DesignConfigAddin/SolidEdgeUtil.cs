using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using SolidEdge.Assembly.Interop;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.IO;
using SolidEdge.Framework.Interop;
using AddInStorage;
using Microsoft.CSharp.RuntimeBinder;
using Binder = Microsoft.CSharp.RuntimeBinder.Binder;
#if NEWTONSOFT_JSON
using Newtonsoft.Json.Linq;
#else
#endif



namespace GardeFen.DesignConfigAddin
{
    public static partial class SolidEdgeUtil
    {

        // Returns true if any files were saved and possibly modified
        public static bool AssemblySaveAs(this AssemblyDocument asm, string newPath, string newAsmFileName, bool removeRules)
        {
            Occurrences occs = null;
            try
            {
                if (asm == null)
                    return false;

                string newAsmFullPath = Path.Combine(newPath, newAsmFileName);
                if (PathUtil.IsSameFileFolder(newAsmFullPath, asm.FullName))
                {
                    if (removeRules)
                    {
                        DataModel dm = null;
                        StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)asm, dm);
                        DelCustomProperty((SolidEdgeDocument)asm, Const.Prop_SEDC);
                    }

                    asm.SaveAs(newAsmFullPath);
                    return true;
                }

                if (!Directory.Exists(newPath))
                    Directory.CreateDirectory(newPath);

                occs = asm.Occurrences;

                HashSet<string> alreadySaved = new HashSet<string>();

                foreach (Occurrence occ in occs)
                {
                    SaveOccurrence(occ, newPath, alreadySaved);
                    Marshal.ReleaseComObject(occ);
                }
                if (removeRules)
                {
                    DataModel dm = null;


                    StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)asm, dm);
                    DelCustomProperty((SolidEdgeDocument)asm, Const.Prop_SEDC);

                }
                if (File.Exists(newAsmFullPath))
                    File.Delete(newAsmFullPath);

                asm.SaveAs(newAsmFullPath);


                //clean all lock files
                string[] fileList = System.IO.Directory.GetFiles(newPath, "*.selock", SearchOption.AllDirectories);
                foreach (string filePath in fileList)
                {
                    try
                    {
                        System.IO.File.Delete(filePath);
                    }
                    catch
                    {

                    }
                }

                return true;
            }
            finally
            {
                if (occs != null)
                    Marshal.ReleaseComObject(occs);
            }
        }

        private static void SaveOccurrence(Occurrence occ, string newPath, HashSet<string> alreadySaved)
        {
            string builddimension_ = "";
            SolidEdgeDocument doc = null;
            SubOccurrences suboccs = null;
            try
            {


                if (!OccSanityCheck(occ, ref builddimension_))
                    return;

                string fileNameInOcc = PathUtil.StripFamilyName(GetFilenameFromOcc(occ));
                string fileName = Path.GetFileName(fileNameInOcc);

                if (alreadySaved.Contains(fileName))
                    return;

                alreadySaved.Add(fileName);

                try
                {
                    occ.MakeWritable();
                }
                catch { }


                if (occ.Subassembly)
                {
                    try
                    {
                        suboccs = occ.SubOccurrences;
                    }
                    catch
                    {

                        var suboccDoc = (AssemblyDocument)occ.OccurrenceDocument;
                        foreach (Occurrence suboccOcc in suboccDoc.Occurrences)
                        {
                            SaveOccurrence(suboccOcc, newPath, alreadySaved);
                            Marshal.ReleaseComObject(suboccOcc);
                        }
                    }
                    if (suboccs != null)
                    {
                        foreach (SubOccurrence subocc in suboccs)
                        {
                            SaveSubOccurrence(subocc, newPath, alreadySaved);
                            Marshal.ReleaseComObject(subocc);
                        }
                    }
                }

                string newFilePath = Path.Combine(newPath, fileName);

                if (File.Exists(newFilePath))
                    File.Delete(newFilePath);

                doc = (SolidEdgeDocument)occ.OccurrenceDocument;


                doc.SaveAs(newFilePath);

                CopyDraftFileIfFound(fileNameInOcc, newPath);
            }
            finally
            {
                if (suboccs != null)
                    Marshal.ReleaseComObject(suboccs);

                if (doc != null)
                    Marshal.ReleaseComObject(doc);
            }
        }

        private static void SaveSubOccurrence(SubOccurrence subOcc, string newPath, HashSet<string> alreadySaved)
        {
            Occurrence occ = null;
            string builddimension_ = "";
            SolidEdgeDocument doc = null;
            SubOccurrences suboccs = null;
            try
            {


                if (!OccSanityCheck(subOcc, ref builddimension_))
                    return;

                string fileNameInOcc = PathUtil.StripFamilyName(subOcc.SubOccurrenceFileName);
                string fileName = Path.GetFileName(fileNameInOcc);

                if (alreadySaved.Contains(fileName))
                    return;

                alreadySaved.Add(fileName);


                occ = subOcc.ThisAsOccurrence;
                try
                {
                    occ.MakeWritable();
                }
                catch { }

                if (subOcc.Subassembly)
                {

                    suboccs = subOcc.SubOccurrences;
                    if (suboccs != null)
                    {
                        foreach (SubOccurrence subocc in suboccs)
                        {
                            SaveSubOccurrence(subocc, newPath, alreadySaved);
                        }
                    }
                }

                string newFilePath = Path.Combine(newPath, fileName);

                if (File.Exists(newFilePath))
                    File.Delete(newFilePath);

                doc = (SolidEdge.Framework.Interop.SolidEdgeDocument)occ.OccurrenceDocument;


                doc.SaveAs(newFilePath);

                CopyDraftFileIfFound(fileNameInOcc, newPath);
            }
            finally
            {
                if (suboccs != null)
                    Marshal.ReleaseComObject(suboccs);

                if (occ != null)
                    Marshal.ReleaseComObject(occ);

                if (doc != null)
                    Marshal.ReleaseComObject(doc);
            }
        }

        private static void CopyDraftFileIfFound(string fileName, string newPath)
        {
            string draftFile = Path.ChangeExtension(fileName, "dft");
            if (File.Exists(draftFile))
            {
                string newDraftFileName = Path.Combine(newPath, Path.GetFileName(draftFile));
                if (File.Exists(newDraftFileName))
                    File.Delete(newDraftFileName);
                File.Copy(draftFile, newDraftFileName, true);
            }
        }

        public static List<Occurrence> GetOccurrences(AssemblyDocument asm)
        {
            List<Occurrence> outOccs = new List<Occurrence>();

            if (asm == null)
                return outOccs;
            foreach (Occurrence occ in asm.Occurrences)
            {
                outOccs.Add(occ);
            }
            return outOccs;
        }
        public static OccurrenceInfo CollectOccurrences(AssemblyDocument asm, OccurrenceFilterDelegate FilterCallback)
        {
            OccurrenceInfo occInfo = null;
            Occurrences occs = null;

            try
            {
                occInfo = new OccurrenceInfo(asm);
                occs = asm.Occurrences;
                foreach (Occurrence occ in occs)
                {
                    TraverseOccurrence(occInfo, occ, FilterCallback);
                    Marshal.ReleaseComObject(occ);
                }
            }
            finally
            {
                if (occs != null)
                    Marshal.ReleaseComObject(occs);
            }
            return occInfo;
        }

        private static void TraverseOccurrence(OccurrenceInfo parent, Occurrence occ, OccurrenceFilterDelegate FilterCallback)
        {
            SubOccurrences suboccs = null;

            try
            {
                OccurrenceInfo occInfo = new OccurrenceInfo(occ);

                // if there is a custom filter callback for the occurrence, use it to filter it out
                if (FilterCallback != null)
                {
                    if (!FilterCallback(parent, occ))
                        return;
                }

                parent.Children.Add(occInfo);


                if (occ.Subassembly)
                {
                    suboccs = occ.SubOccurrences;
                    if (suboccs != null)
                    {
                        foreach (SubOccurrence subocc in suboccs)
                        {
                            TraverseSubOccurrence(occInfo, subocc, FilterCallback);

                            Marshal.ReleaseComObject(subocc);
                        }
                    }
                }
            }
            finally
            {
                if (suboccs != null)
                    Marshal.ReleaseComObject(suboccs);
            }
        }
        private static void TraverseSubOccurrence(OccurrenceInfo parent, SubOccurrence subOcc, OccurrenceFilterDelegate FilterCallback)
        {
            SubOccurrences suboccs = null;

            try
            {
                string occName = string.Empty;
                try
                {
                    occName = subOcc.Name;
                }
                catch
                {
                    return;
                }

                OccurrenceInfo occInfo = new OccurrenceInfo(subOcc);

                // if there is a custom filter callback for the occurrence, use it to filter it out
                if (FilterCallback != null)
                {
                    if (!FilterCallback(parent, subOcc.ThisAsOccurrence))
                        return;
                }

                parent.Children.Add(occInfo);

                if (subOcc.Subassembly)
                {
                    suboccs = subOcc.SubOccurrences;
                    if (suboccs != null)
                    {
                        foreach (SubOccurrence subocc in suboccs)
                        {
                            TraverseSubOccurrence(occInfo, subocc, FilterCallback);
                        }
                    }
                }
            }
            finally
            {
                if (suboccs != null)
                    Marshal.ReleaseComObject(suboccs);
            }
        }

        private static SubOccurrence FindSubOccurrenceByName(AssemblyDocument asm, string name)
        {
            foreach (Occurrence occ in asm.Occurrences)
            {
                if (occ.Subassembly)
                {
                    foreach(SubOccurrence subOcc in occ.SubOccurrences)
                    {
                        SubOccurrence result = FindSubOccurrenceByName(subOcc, name);
                        if (result != null)
                            return result;
                    }

                    Marshal.ReleaseComObject(occ);
                }
            }
            return null;
        }
        private static SubOccurrence FindSubOccurrenceByName(SubOccurrence suboccParent, string name)
        {
            if (suboccParent.Name == name)
                return suboccParent;

            if (!suboccParent.Subassembly)
                return null;

            foreach (SubOccurrence subOcc in suboccParent.SubOccurrences)
            {
                SubOccurrence result = FindSubOccurrenceByName(subOcc, name);
                if (result != null)
                    return result;

                Marshal.ReleaseComObject(subOcc);
            }

            return null;
        }

        public static List<string> GetConfigMembers(AssemblyDocument asm)
        {
            List<string> nameList = new List<string>();
            if (asm == null)
                return null;
            Configurations cfgs = asm.Configurations;
            foreach (Configuration cfg in cfgs)
            {
                nameList.Add(cfg.Name);
            }
            return nameList;
        }
        public static object GetObjectFromBase64Key(this SolidEdgeContext context, string key, string occname = "")
        {
            try
            {
                if (key == "$MISSINGFILEKEY$")
                    return null;
                if (key == "$MAINASMKEY$")
                    return context.asmDoc;
                if (key == "$MAINOCCKEY$")
                    return context.asmOcc;

                Occurrence outOcc;
                SubOccurrence outSubOcc;
                GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

                if (outOcc == null && outSubOcc == null)
                    return GetSuppressedDocument(context.asmDoc, occname);

                if (outSubOcc != null)
                    return outSubOcc;
                if (outOcc != null)
                    return outOcc;

                return null;

            }
            catch
            {

            }

            return null;
        }

        public static object GetMainDocOrOccurrenceFromBase64Key(this SolidEdgeContext context, string key, string occname = "")
        {
            try
            {
                if (key == "$MISSINGFILEKEY$")
                    return null;
                if (key == "$MAINASMKEY$")
                    return context.asmDoc;
                if (key == "$MAINOCCKEY$")
                    return context.asmOcc;

                Occurrence outOcc;
                SubOccurrence outSubOcc;
                GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

                if (outOcc == null && outSubOcc == null)
                    return GetSuppressedDocument(context.asmDoc, occname);

                return GetAsOccurrence(outOcc, outSubOcc);
            }
            catch
            {

            }

            return null;
        }

        public static SolidEdgeDocument GetDocumentFromBase64Key(SolidEdgeContext context, string key, string subpartname = "")
        {
            object outObj = GetMainDocOrOccurrenceFromBase64Key(context, key, subpartname);

            SolidEdgeDocument outDoc = outObj as SolidEdgeDocument;
            if (outDoc != null)
                return outDoc;

            Occurrence outOcc = outObj as Occurrence;
            if (outOcc != null)
                return (SolidEdgeDocument)outOcc.OccurrenceDocument;

            return null;
        }
        public static SolidEdgeDocument GetDocumentAndOccFromBase64Key(SolidEdgeContext context, string key, out Occurrence outOcc)
        {
            outOcc = null;

            object outObj = GetMainDocOrOccurrenceFromBase64Key(context, key, "");

            SolidEdgeDocument outDoc = outObj as SolidEdgeDocument;
            if (outDoc != null)
                return outDoc;

            outOcc = outObj as Occurrence;
            if (outOcc != null)
                return (SolidEdgeDocument)outOcc.OccurrenceDocument;

            return null;
        }

        public static bool IsBase64RefKeyValid(SolidEdgeContext context, string key)
        {
            if (key == "$MISSINGFILEKEY$")
                return false;
            if (key == "$DRAFTFILEKEY$")
                return false;
            if (key == "$MAINASMKEY$")
                return context.asmDoc != null;
            if (key == "$MAINOCCKEY$")
                return context.asmOcc != null;

            byte[] karr = Convert.FromBase64String(key);
            System.Array ka = karr.ToArray<byte>();
            object outObj = null;

            try
            {
                context.asmDoc.BindKeyToObject(ref ka, out outObj);
            }
            catch (Exception)
            {
                return false;
            }

            if (outObj == null)
                return false;

            Occurrence outOcc = null;
            SubOccurrence outSubocc = null;

            bool isAssy = false;
            string keyName = string.Empty;


            try
            {
                if (outObj is SolidEdge.Assembly.Interop.Occurrence)
                {
                    outOcc = outObj as Occurrence;
                    keyName = outOcc.Name;
                    isAssy = IsAssembly(outOcc);
                }
                if (outObj is SubOccurrence)
                {
                    outSubocc = outObj as SubOccurrence;
                    keyName = outSubocc.Name;
                    isAssy = IsAssembly(outSubocc);
                }

            }
            catch (Exception)
            {
                return false;
            }

            if (isAssy)
            {
                string findkey = string.Empty;
                try
                {
                    if (outObj is Occurrence)
                        findkey = GetBase64RefKey(AsOccurrence(outObj));

                    if (outObj is SubOccurrence)
                        findkey = GetBase64RefKey(AsSubOccurrence(outObj));

                    if (!string.IsNullOrEmpty(findkey))
                    {
                        if (key != findkey)
                        {
                            return false;
                        }
                    }
                }
                catch { }

            }

            return true;
        }

        public static bool DecodeBase64RefKey(string keySpec, out string outKey)
        {
            outKey = string.Empty;
            if (string.IsNullOrEmpty(keySpec))
                return false;

            if (keySpec.StartsWith("KEY:"))
            {
                outKey = keySpec.Substring(4);
                return true;
            }

            if (keySpec.Length < 96)
                return false;
            if (keySpec.StartsWith("A") && keySpec.EndsWith("="))
            {
                outKey = keySpec;
                return true;
            }
            return false;
        }

        public static SubOccurrence AsSubOccurrence(Occurrence occ)
        {
            if (occ == null)
                return null;
            return FindSubOccurrenceByName(occ.TopLevelDocument, occ.Name);
        }

        public static AssemblyDocument GetParentAsmFromBase64Key(SolidEdgeContext context, string key)
        {
            if (string.IsNullOrEmpty(key))
                return null;
            if (key == "$MISSINGFILEKEY$")
                return null;
            if (key == "$DRAFTFILEKEY$")
                return null;
            if (key == "$MAINASMKEY$")
                return null;

            Occurrence outOcc;
            SubOccurrence outSubOcc;
            GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

            if (outSubOcc == null && outOcc != null)
                return context.asmDoc;

            if (outSubOcc != null)
                return ToSolidEdgeDocument(outSubOcc.Parent) as AssemblyDocument;

            return null;

        }

        public static List<Occurrence> GetParentAsmOccurrencesFromBase64Key(SolidEdgeContext context, string key)
        {
            List<Occurrence> outChildOccs = new List<Occurrence>();
            if (string.IsNullOrEmpty(key))
                return null;
            if (key == "$MISSINGFILEKEY$")
                return null;
            if (key == "$MAINASMKEY$")
                return null;

            Occurrence outOcc;
            SubOccurrence outSubOcc;
            GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

            AssemblyDocument asm = null;
            if (outSubOcc == null && outOcc != null)
                asm = context.asmDoc;

            if (outSubOcc != null)
                asm = ToSolidEdgeDocument(outSubOcc.Parent) as AssemblyDocument;

            if (asm != null)
            {
                foreach (Occurrence occ in asm.Occurrences)
                {
                    outChildOccs.Add(occ);
                }
            }

            return outChildOccs;
        }

        public static object GetAsmOrOccOrSuboccFromBase64Key(this SolidEdgeContext context, string key)
        {
            if (string.IsNullOrEmpty(key))
                return null;
            if (key == "$MISSINGFILEKEY$")
                return null;
            if (key == "$DRAFTFILEKEY$")
                return null;
            if (key == "$MAINASMKEY$")
                return context.asmDoc;
            if (key == "$MAINOCCKEY$")
                return context.asmOcc;

            Occurrence outOcc;
            SubOccurrence outSubOcc;
            GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

            if (outSubOcc != null)
                return outSubOcc;

            if (outOcc != null)
                return outOcc;

            return null;

        }
        public static Occurrence GetOccurrenceFromBase64Key(this SolidEdgeContext context, string key)
        {
            if (string.IsNullOrEmpty(key))
                return null;
            if (key == "$MISSINGFILEKEY$")
                return null;
            if (key == "$DRAFTFILEKEY$")
                return null;
            if (key == "$MAINASMKEY$")
                return null;

            Occurrence outOcc;
            SubOccurrence outSubOcc;
            GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

            return GetAsOccurrence(outOcc, outSubOcc);
        }

        public static object GetOccOrSuboccFromBase64Key(SolidEdgeContext context, string key)
        {
            if (string.IsNullOrEmpty(key))
                return null;
            if (key == "$MISSINGFILEKEY$")
                return null;
            if (key == "$DRAFTFILEKEY$")
                return null;
            if (key == "$MAINASMKEY$")
                return null;

            Occurrence outOcc;
            SubOccurrence outSubOcc;
            GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

            if (outSubOcc != null)
                return outSubOcc;

            if (outOcc != null)
                return outOcc;

            return null;

        }

        [DebuggerHidden]
        public static void GetOccurrenceFromBase64Key(this SolidEdgeContext context, string key, out Occurrence occ, out SubOccurrence subocc)
        {
            occ = null; subocc = null;

            if (string.IsNullOrEmpty(key))
                return;
            if (key == "$MISSINGFILEKEY$")
                return;
            if (key == "$DRAFTFILEKEY$")
                return;
            if (key == "$MAINASMKEY$")
                return;
            if (key == "$MAINOCCKEY$")
            {
                occ = context.asmOcc;
                return;
            }

            byte[] karr = Convert.FromBase64String(key);
            System.Array ka = karr.ToArray<byte>();
            object outObj = null;

            try
            {
                context.asmDoc.BindKeyToObject(ref ka, out outObj);
            }
            catch(UnauthorizedAccessException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                Debugger.Log(1, "BindKeyToObject", ex.Message);
            }

            if (outObj != null)
            {
                if (outObj is SubOccurrence)
                {
                    subocc = outObj as SubOccurrence;
                }
                else if (outObj is Occurrence)
                {
                    occ = outObj as Occurrence;
                }
            }
        }


        public static InternalComponent GetInternalComponentFromBase64Key(SolidEdgeContext context, string key)
        {
            if (string.IsNullOrEmpty(key))
                return null;
            if (key == "$MISSINGFILEKEY$")
                return null;
            if (key == "$DRAFTFILEKEY$")
                return null;
            if (key == "$MAINASMKEY$")
                return null;

            Occurrence outOcc;
            SubOccurrence outSubOcc;
            GetOccurrenceFromBase64Key(context, key, out outOcc, out outSubOcc);

            Occurrence occ = GetAsOccurrence(outOcc, outSubOcc);

            if (occ.IsInternalComponent)
            {
                return occ.InternalComponent;
            }

            return null;
        }

        public static string GetBase64RefKey(this Occurrence occ)
        {
            string outkey = string.Empty;
            if (occ != null)
            {
                Array OccsReferenceKeyArray = System.Array.CreateInstance(typeof(byte), 0);
                byte[] okbytearr;
                object OccsReferenceKey = new object();
                occ.GetReferenceKey(ref OccsReferenceKeyArray, out OccsReferenceKey);
                okbytearr = (byte[])OccsReferenceKeyArray;
                outkey = Convert.ToBase64String(okbytearr);
            }
            return outkey;
        }
        public static string GetBase64RefKey(this SubOccurrence subocc)
        {
            string outkey = string.Empty;
            if (subocc != null)
            {
                Array OccsReferenceKeyArray = System.Array.CreateInstance(typeof(byte), 0);
                byte[] okbytearr;
                object OccsReferenceKey = new object();
                subocc.GetReferenceKey(ref OccsReferenceKeyArray, out OccsReferenceKey);
                okbytearr = (byte[])OccsReferenceKeyArray;
                outkey = Convert.ToBase64String(okbytearr);
            }
            return outkey;
        }

        public static string GetBase64RefKeyFromOccurrence(Occurrence occ, SubOccurrence subocc)
        {
            string builddimension_ = null;

            if (subocc != null)
            {
                builddimension_ = GetBase64RefKey(subocc);
            }
            else if (occ != null)
            {
                builddimension_ = GetBase64RefKey(occ);
            }

            return builddimension_;
        }
    }
}
