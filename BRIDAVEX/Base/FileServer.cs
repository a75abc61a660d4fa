// BRIDAVEX.Base.FileServer: file and folder helpers of the framework. Paths of the product's
// files use backslashes; Mono's MONO_IOMAP (start.sh) maps them.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic;

namespace BRIDAVEX.Base
{
   public static class FileServer
   {
      [Flags]
      public enum FILE_ATTRIBUTE
      {
         Normal = 0,
         ReadOnly = 1,
         Hidden = 2,
         System = 4,
         Archive = 32
      }

      /// <summary>The manager of files on a managed platform; Nothing when files are local.</summary>
      public static ManagedFileMan mfm = null;

      private static string Norm(string p) { return (p ?? "").Replace('\\', Path.DirectorySeparatorChar); }

      public static bool FileExists(string path) { return !string.IsNullOrEmpty(path) && File.Exists(Norm(path)); }

      public static string BuildPath(params string[] parts)
      {
         string result = "";
         foreach (string p in parts)
         {
            if (string.IsNullOrEmpty(p)) continue;
            if (result == "") result = p;
            else result = result.TrimEnd('\\', '/') + Path.DirectorySeparatorChar + p.TrimStart('\\', '/');
         }
         return result;
      }

      /// <summary>The extension without its dot; "" when there is none.</summary>
      public static string GetExtensionName(string path)
      {
         string name = GetFileName(path);
         int i = name.LastIndexOf('.');
         return i < 0 ? "" : name.Substring(i + 1);
      }

      public static string GetFileName(string path)
      {
         string p = path ?? "";
         int i = p.LastIndexOfAny(new[] { '\\', '/' });
         return i < 0 ? p : p.Substring(i + 1);
      }

      public static string GetFileNameWithoutExtension(string path)
      {
         string name = GetFileName(path);
         int i = name.LastIndexOf('.');
         return i < 0 ? name : name.Substring(0, i);
      }

      public static string GetParentFolderName(string path)
      {
         string p = (path ?? "").TrimEnd('\\', '/');
         int i = p.LastIndexOfAny(new[] { '\\', '/' });
         return i < 0 ? "" : p.Substring(0, i);
      }

      /// <summary>Adds ext with a dot: ("QuickSelect", "3") gives "QuickSelect.3".</summary>
      public static string AddExtension(string name, string ext) { return string.IsNullOrEmpty(ext) ? name : name + "." + ext.TrimStart('.'); }

      public static string GetTempDirectory() { return Path.GetTempPath(); }

      public static void DeleteFile(string path, bool force)
      {
         string p = Norm(path);
         if (!File.Exists(p)) return;
         if (force) File.SetAttributes(p, FileAttributes.Normal);
         File.Delete(p);
      }

      /// <summary>Case-insensitive, and backslash and slash count as the same.</summary>
      public static bool CompareFileNames(string a, string b)
      {
         return string.Equals(Norm(a), Norm(b), StringComparison.OrdinalIgnoreCase);
      }

      public static void Copy(string source, string dest, bool overwrite)
      {
         string d = Norm(dest);
         string dir = Path.GetDirectoryName(d);
         if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
         File.Copy(Norm(source), d, overwrite);
      }

      /// <summary>The data file of a part: the .smp file beside it with the same name.</summary>
      public static string GetDataPath(string path)
      {
         return BuildPath(GetParentFolderName(path), GetFileNameWithoutExtension(path) + ".smp");
      }

      /// <summary>
      /// True when the part's data can be read: a .smp file is its own data; a DAT_ file needs its
      /// .smp beside it; any other file carries its data itself.
      /// </summary>
      public static bool DAT_fileExists(string path)
      {
         if (string.Equals(GetExtensionName(path), "smp", StringComparison.OrdinalIgnoreCase)) return FileExists(path);
         if (GetFileNameWithoutExtension(path).StartsWith("DAT_", StringComparison.Ordinal)) return FileExists(GetDataPath(path));
         return true;
      }

      /// <summary>Files of a folder matching pattern, by full path.</summary>
      public static string[] GetFiles(string folder, string pattern, bool recursive)
      {
         string f = Norm(folder);
         if (!Directory.Exists(f)) return new string[0];
         return Directory.GetFiles(f, pattern, recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly);
      }

      private static bool Matches(string file, Collection filters)
      {
         if (filters == null || filters.Count == 0) return true;
         string name = GetFileName(file);
         foreach (object f in filters)
         {
            string rx = "^" + Regex.Escape(Convert.ToString(f)).Replace("\\*", ".*").Replace("\\?", ".") + "$";
            if (Regex.IsMatch(name, rx, RegexOptions.IgnoreCase)) return true;
         }
         return false;
      }

      private static IEnumerable<string> Walk(string strPath, bool bIncludeSubdir, Collection filters)
      {
         string p = Norm(strPath);
         if (!Directory.Exists(p)) throw new DirectoryNotFoundException(strPath);
         foreach (string f in Directory.GetFiles(p, "*", bIncludeSubdir ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
            if (Matches(f, filters)) yield return f;
      }

      /// <summary>Adds the files of strPath (and its subfolders) that match one of the filters; a
      /// Nothing filter takes all. Keys are the full paths; values the full path or the file name.</summary>
      public static void RecurseTree(string strPath, bool bWithFullPath, bool bIncludeSubdir, ref Dictionary<string, string> sdResultFiles, Collection filters)
      {
         if (sdResultFiles == null) sdResultFiles = new Dictionary<string, string>();
         foreach (string f in Walk(strPath, bIncludeSubdir, filters))
            if (!sdResultFiles.ContainsKey(f)) sdResultFiles.Add(f, bWithFullPath ? f : GetFileName(f));
      }

      public static void RecurseTree(string strPath, bool bWithFullPath, bool bIncludeSubdir, ref Collection clResultFiles, Collection filters)
      {
         if (clResultFiles == null) clResultFiles = new Collection();
         foreach (string f in Walk(strPath, bIncludeSubdir, filters))
            clResultFiles.Add(bWithFullPath ? f : GetFileName(f));
      }

      /// <summary>Local paths are their own UNC form here; the folder is taken without a trailing separator.</summary>
      public static string GetUNC(string path) { return (path ?? "").TrimEnd('\\', '/'); }

      public static string GetLocalPath(string path) { return path; }

      /// <summary>Reads a text file; code 8 reads UTF-8, others the default encoding.</summary>
      public static string ReadFromTextFile(string path, int code)
      {
         using (var r = new StreamReader(Norm(path), code == 8 ? Encoding.UTF8 : Encoding.Default))
            return r.ReadToEnd();
      }

      public static void WriteToTextFile(string path, object value, bool append, int code)
      {
         using (var w = new StreamWriter(Norm(path), append, code == 8 ? new UTF8Encoding(false) : Encoding.Default))
            w.Write(Convert.ToString(value));
      }

      public static FILE_ATTRIBUTE GetFileAttribute(string path) { return (FILE_ATTRIBUTE)(int)File.GetAttributes(Norm(path)); }

      public static void SetFileAttribute(string path, FILE_ATTRIBUTE attribute)
      {
         File.SetAttributes(Norm(path), attribute == FILE_ATTRIBUTE.Normal ? FileAttributes.Normal : (FileAttributes)(int)attribute);
      }

      /// <summary>The install folder of the CAD host (machine setting CADInstallPath).</summary>
      public static string GetSEInstallPath() { return RegServer.GetMachineTopSetting("CADInstallPath", AppDomain.CurrentDomain.BaseDirectory); }

      /// <summary>The path of a file on the managed platform; files stay local here, so the path itself.</summary>
      public static string GetManagedPath(string path, bool create) { return path; }

      /// <summary>Throws FilenameExistsInDB when another document already has the file name.</summary>
      public static void CheckExistingManaged(string managedPath)
      {
         string id = DB.DBDoc.GetDocByFilename(GetFileNameWithoutExtension(managedPath));
         if (id != "#" && !CompareFileNames(id, managedPath)) throw new FilenameExistsInDB(managedPath);
      }

      /// <summary>The local path to read the file from; local files are read in place.</summary>
      public static string DownloadForRead(string path) { return path; }
   }

   /// <summary>Files on a managed platform; here the files are local.</summary>
   public class ManagedFileMan
   {
      /// <summary>Set while several documents are generated in a row.</summary>
      public static bool MultiGenMode;
      public void Init() { }
   }
}
