/*
 * Runs a batch file or an executable without a window, waits for it to exit and reports through
 * the optional log delegate; dll and other extensions throw. Batch runs forward each output and
 * error line, while exe runs report only the exit code.
 */
using System;
using System.Diagnostics;
using System.IO;

namespace GardeFen.DesignConfigAddin
{
	static class ProcessUtils
	{
		public static void ShellExecute (string execFile, string arguments, Action<string> log)
		{
			if (!File.Exists(execFile))
			{
				throw new FileNotFoundException(execFile);
			}

			// The result is matched case-sensitively against bat, exe and dll, and any other value
			// reaches the default throw.
			var ext = PathUtil.GetFileExt(execFile, true);
			switch (ext)
			{
				case "bat":		// batch files
					using (var p = new Process())
					{
						p.StartInfo.FileName = execFile;
						p.StartInfo.Arguments = arguments;

						p.StartInfo.UseShellExecute = false;
						p.StartInfo.RedirectStandardOutput = true;
						p.StartInfo.RedirectStandardError = true;
						p.StartInfo.CreateNoWindow = true;
						p.OutputDataReceived += (sender, e) =>
						{
							// Null Data marks the end of a stream and is skipped. Output lines get
							// a space prefix and error lines get "! ".
							if (e.Data != null && log != null) log(" " + e.Data);
						};
						p.ErrorDataReceived += (sender, e) =>
						{
							if (e.Data != null && log != null) log("! " + e.Data);
						};
						p.Start();
						p.BeginOutputReadLine();
						p.BeginErrorReadLine();
						p.WaitForExit();
					}
					break;
				case "exe":
					using (var p = new Process())
					{
						p.StartInfo.FileName = execFile;
						p.StartInfo.Arguments = arguments;

						p.StartInfo.UseShellExecute = false;
						p.StartInfo.RedirectStandardOutput = true;
						p.StartInfo.RedirectStandardError = true;
						p.StartInfo.CreateNoWindow = true;
						p.Start();
						// Both pipes are read asynchronously even though no handlers are attached,
						// which drains them so the child cannot block on a full buffer.
						p.BeginOutputReadLine();
						p.BeginErrorReadLine();
						p.WaitForExit();
						int exitCode = p.ExitCode;
						if (log != null)
						{
							log(string.Format(">ExitCode: {0}", exitCode));
						}
					}
					break;
				case "dll":
					throw new NotImplementedException("Execution of DLL macros not implemented yet.");
				default:
					throw new ArgumentOutOfRangeException("Cannot execute files with extension [" + ext + "]");
			}
		}
	}
}
