/*
 * Accepts a path only if the file exists and its extension is ".dft" in any letter case, for
 * example "A.DFT"; any other path yields false.
 */
using System;
using System.IO;

namespace DrawingCompare
{
    public static class FileValidator
    {
        public const string SEDraftFileExtention = ".dft";
        public static bool IsValidDraftFile(string filePath)
        {
            if (!File.Exists(filePath))
            {
                return false;
            }

            if (!Path.GetExtension(filePath).ToLower().Equals(SEDraftFileExtention))
            {
                return false;
            }
            return true;
        }
    }
}
