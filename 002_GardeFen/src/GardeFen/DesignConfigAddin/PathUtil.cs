using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// Path access utilities
    /// </summary>
    static class PathUtil
    {
        /// <summary>
        /// Uses the Win32 shlwapi PathRelativePathTo function. An attribute of 0 treats both paths
        /// as files.
        /// </summary>
        [DllImport("shlwapi.dll")]
        static extern bool PathRelativePathTo(
          StringBuilder lpszDst,
          string from,
          uint attrFrom,
          string to,
          uint attrTo);

        /// <summary>
        /// Get file name with extension from path
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public static string GetFileName(string filename)
        {
            return Path.GetFileName(filename);
        }

        /// <summary>
        /// Get file name without extension
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public static string GetFileBase(string filename)
        {
            return Path.GetFileNameWithoutExtension(filename);
        }

        /// <summary>
        /// Get the extension of the passed filename
        /// </summary>
        /// <param name="filename"></param>
        /// <returns>extension without dot</returns>
        public static string GetFileExt(string fileName)
        {
            return GetFileExt(fileName, false, false);
        }

        /// <summary>
        /// Get the extension of the passed filename
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="toLowerCase">If true return the file extension with all characters converted to lower case</param>
        /// <returns>extension without dot</returns>
        public static string GetFileExt(string fileName, bool toLowerCase)
        {
            return GetFileExt(fileName, toLowerCase, false);
        }

        /// <summary>
        /// Get the extension of the passed filename
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="toLowerCase">If true return the file extension with all characters converted to lower case</param>
        /// <param name="includeDot">Set to false to exclude the . from the path names extension</param>
        /// <returns>extension</returns>
        public static string GetFileExt(string fileName, bool toLowerCase, bool includeDot)
        {
            if (string.IsNullOrWhiteSpace(fileName))
                return null; //invalid value

            string fileExt = Path.GetExtension(fileName);
            if (fileExt != null)
            {
                if (!includeDot)
                    fileExt = fileExt.TrimStart('.');

                // A '!' in the extension separates a family member, e.g. "asm!Member" gives "asm".
                if (fileExt.Contains("!"))
                    fileExt = fileExt.Split('!')[0];

                if (toLowerCase)
                    fileExt = fileExt.ToLower();
            }

            return fileExt;
        }

        /// <summary>
        /// Change just the extension of path to a new extension
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="newext"></param>
        /// <returns></returns>
        public static string ChangeExt(string filename, string newext)
        {
            // Path.GetDirectoryName returns null for a root path, and Path.Combine throws on null.
            return Path.Combine(Path.GetDirectoryName(filename), Path.GetFileNameWithoutExtension(filename) + "." + newext.TrimStart(".".ToCharArray()));
        }

        /// <summary>
        /// Change only the base of the path to a new base
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="newbase"></param>
        /// <returns></returns>
        public static string ChangeBase(string filename, string newbase)
        {
            return Path.Combine(Path.GetDirectoryName(filename), newbase + Path.GetExtension(filename));
        }

        /// <summary>
        /// Prefix base file name Usefull to keep file to te same directory but also keep it grouped by family
        /// Example AppendFileBasePrefix("C:\films\BeforeEveryThanks.aviref", "asm_") -> "C:\films\asm_BeforeEveryThanks.aviref"
        /// </summary>
        /// <param name="filename"></param>
        /// <param name="prefix"></param>
        /// <returns></returns>
        public static string AppendFileBasePrefix(string filename, string prefix)
        {
            return Path.Combine(Path.GetDirectoryName(filename), prefix + Path.GetFileNameWithoutExtension(filename) + Path.GetExtension(filename));
        }

        public static string AppendFileBaseSuffix(string filename, string suffix)
        {
            return Path.Combine(Path.GetDirectoryName(filename), Path.GetFileNameWithoutExtension(filename) + suffix + Path.GetExtension(filename));
        }

        /// <summary>
        /// This works correctly. But if the from is file and also folder, then the files sits in the subfolder named as the file
        /// </summary>
        /// <param name="fromPath"></param>
        /// <param name="toPath"></param>
        /// <returns></returns>
        public static string GetRelativePath(string fromPath, string toPath)
        {
            if (string.IsNullOrEmpty(fromPath))
            {
                throw new ArgumentNullException("fromPath");
            }

            if (string.IsNullOrEmpty(toPath))
            {
                throw new ArgumentNullException("toPath");
            }


            // Paths without an extension get a trailing separator, so the URI treats them as
            // folders. A folder named with a dot is treated as a file.
            Uri from = new Uri(AppendDirectorySeparatorChar(fromPath, true));
            Uri to = new Uri(AppendDirectorySeparatorChar(toPath, true));

            // Different schemes cannot be made relative, so the absolute path is returned
            // unchanged.
            if (from.Scheme != to.Scheme)
            {
                return toPath;
            }

            Uri relativeUri = from.MakeRelativeUri(to);
            // MakeRelativeUri escapes characters such as spaces to %20, so the result is unescaped
            // back.
            string relativePath = Uri.UnescapeDataString(relativeUri.ToString());

            if (string.Equals(to.Scheme, Uri.UriSchemeFile, StringComparison.OrdinalIgnoreCase))
            {
                relativePath = relativePath.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar);
            }
            // If the URIs differ in host, the result stays absolute. Only the file prefix is
            // stripped from it.
            if (relativePath.StartsWith(@"file:\\\")) relativePath = relativePath.Replace(@"file:\\\", "");
            else if (relativePath.StartsWith(@"file:\\")) relativePath = relativePath.Substring("file:".Length);
            return relativePath;
        }

        public static string QualifyPath(string path)
        {
            //Return path that ends with backslash
            return AppendDirectorySeparatorChar(path, false);
        }

        private static string AppendDirectorySeparatorChar(string path, bool AvoidIfLooksLikeAFile)
        {
            // Append a slash only if the path is a directory and does not have a slash.
            if (AvoidIfLooksLikeAFile)
            {
                if (!Path.HasExtension(path) && !path.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    return path + Path.DirectorySeparatorChar;
                }
            }
            else
            {
                if (!path.EndsWith(Path.DirectorySeparatorChar.ToString()))
                {
                    return path + Path.DirectorySeparatorChar;
                }
            }

            return path;
        }

        /// <summary>
        /// Gets the path of the web template folder next to the executing assembly
        /// </summary>
        /// <returns></returns>
        public static string GetWebTemplatePath()
        {
            string ExecPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            return Path.Combine(ExecPath, "Web");
        }

        /// <summary>
        /// Target for webmodel and web data
        /// </summary>
        /// <returns></returns>
        public static string GetWebTargetPath()
        {
            return Path.Combine(Path.GetTempPath(), "$RDPLAYER$");
        }

        /// <summary>
        /// Determines whether the path is an absolute path and whether it is valid.
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static bool IsFullPath(string path)
        {
            return !string.IsNullOrWhiteSpace(path)
                && path.IndexOfAny(Path.GetInvalidPathChars().ToArray()) == -1
                && Path.IsPathRooted(path)
                && !Path.GetPathRoot(path).Equals(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal);
        }

        public static bool IsSameFileFullPath(string file1, string file2)
        {
            return string.Compare(file1, file2, StringComparison.OrdinalIgnoreCase) == 0;
        }

        public static bool IsSameFileName(string file1, string file2)
        {
            return string.Compare(Path.GetFileName(file1), Path.GetFileName(file2), StringComparison.OrdinalIgnoreCase) == 0;
        }

        public static bool IsSameFileFolder(string file1, string file2)
        {
            if (string.IsNullOrEmpty(file1)) return false;
            if (string.IsNullOrEmpty(file2)) return false;
            // Trailing backslashes are trimmed so that "C:\a\" and "C:\a" compare equal.
            string folder1 = IsFolder(file1) ? file1.TrimEnd("\\".ToCharArray()) : Path.GetDirectoryName(file1);
            string folder2 = IsFolder(file2) ? file2.TrimEnd("\\".ToCharArray()) : Path.GetDirectoryName(file2);
            return string.Compare(folder1, folder2, StringComparison.OrdinalIgnoreCase) == 0;
        }

        public static bool IsFolder(string path)
        {
            if (string.IsNullOrEmpty(path)) return false;
            if (path.EndsWith("\\")) return true;
            // Any path with a backslash and no extension counts as a folder, whether or not it
            // exists on disk.
            return path.Contains("\\") && string.IsNullOrEmpty(Path.GetExtension(path));
        }


        public static string StripFamilyName(string asmFile)
        {
            return StripFromChar(asmFile, '!');
        }

        public static string StripOccurrenceNumber(string occName)
        {
            return StripFromChar(occName, ':');
        }

        public static string StripFromChar(string str, char ch)
        {
            if (string.IsNullOrEmpty(str)) return str;
            int charPos = str.IndexOf(ch);
            if (charPos < 0) return str;
            return str.Substring(0, charPos);
        }


        /// <summary>
        /// Resolves a file reference to a full path, trying the document path and then the base path
        /// </summary>
        public static bool FileResolve(string basePath, string docPath, string fileRef, out string outFullFilename)
        {
            outFullFilename = fileRef;
            string fullFilename = fileRef;
            // Relative references skip this step. A missing absolute file still tries the lookups
            // below.
            if (IsFullPath(fullFilename))
            {
                if (File.Exists(fullFilename))
                {
                    outFullFilename = fullFilename;
                    return true;
                }
            }

            //Try relative to document path
            if (!string.IsNullOrEmpty(docPath))
            {
                fullFilename = Path.Combine(docPath, fileRef);
                if (File.Exists(fullFilename))
                {
                    outFullFilename = Path.GetFullPath(fullFilename);
                    return true;
                }
            }

            //Try relative to base path
            if (!string.IsNullOrEmpty(basePath))
            {
                fullFilename = Path.Combine(basePath, fileRef);
                if (File.Exists(fullFilename))
                {
                    outFullFilename = Path.GetFullPath(fullFilename);
                    return true;
                }

                //Find the filename in any folder (performance sucks)
                var flist = Directory.GetFiles(basePath, Path.GetFileName(fileRef), SearchOption.AllDirectories);
                if (flist.Length > 0)
                {
                    outFullFilename = flist[0];
                    return true;
                }
            }

            return false;
        }

        public static bool CopyFileNoOverwrite(string source, string target)
        {
            //Copy a file, but never overwrite existing ones
            if (string.IsNullOrEmpty(source)) return false;
            if (string.IsNullOrEmpty(target)) return false;
            if (!File.Exists(source)) return false; //Source must exist!
            if (File.Exists(target)) return false; //Target file must not exist!
            // Returns true only after a copy. Copy exceptions, such as a race after the existence
            // check, propagate to the caller.
            File.Copy(source, target, false);
            return true;
        }

        #region "WinAPI"
        public static string GetRelativePath_API(string from, string to)
        {
            StringBuilder sb = new StringBuilder(1024);
            // The 1024-character buffer exceeds MAX_PATH, which the API needs. On failure the
            // buffer is empty, so "" is returned.
            bool bResult = PathRelativePathTo(sb,
                from, 0,
                to, 0);
            return sb.ToString();
        }
        #endregion
    }
}
