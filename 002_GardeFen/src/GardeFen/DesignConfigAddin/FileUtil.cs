/*
 * Small file-system helpers: delete only if present, a move that overwrites by deleting the target
 * first, and a read-only attribute check and clear.
 */
using System.IO;

namespace GardeFen.DesignConfigAddin
{
	static class FileUtil
	{

		public static void DeleteFileIfExists(string filename)
		{
			if (File.Exists(filename))
			{
				File.Delete(filename);
			}
		}

		public static void MoveFile(string sourceFilename, string targetFilename)
		{
			// File.Move fails on an existing target, so the target is removed first; if the move
			// then fails, the old target is already gone.
			DeleteFileIfExists(targetFilename);
			File.Move(sourceFilename, targetFilename);
		}

		public static bool IsReadOnly(string filename)
		{
			if (File.Exists(filename))
			{
				var attributes = File.GetAttributes(filename);
				return (attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly;
			}
			else throw new FileNotFoundException(filename);
		}

		public static void EnsureWritable(string filename)
		{
			// Checking existence first makes a missing file a no-op, since IsReadOnly throws
			// FileNotFoundException for it.
			if (File.Exists(filename) && IsReadOnly(filename))
			{
				var attributes = File.GetAttributes(filename);
				attributes &= ~FileAttributes.ReadOnly;
				File.SetAttributes(filename, attributes);
			}
		}
	}
}
