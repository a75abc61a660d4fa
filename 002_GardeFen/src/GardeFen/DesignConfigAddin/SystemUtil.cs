using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Diagnostics;
using System.ComponentModel;
using System.IO;
using System.Threading;

namespace GardeFen.DesignConfigAddin
{
	static class SystemUtil
    {
		

        /// <summary>
        /// Declared for direct native tracing; the Debug helpers below go through
        /// System.Diagnostics.Debug, which compiles away unless DEBUG is defined.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "OutputDebugString", CharSet = CharSet.Auto)]
		public static extern void OutputDebugString(string message);

		public static void Debug(string message)
		{
			// The fixed prefix lets these lines be filtered out of a shared debug output stream.
			message = "SEDC: " + message;
			System.Diagnostics.Debug.WriteLine(message);
		}
		public static void Debug(string message, Exception ex)
		{
			Debug(message + ": " + ex.Message);
		}

		public static void Trace (string message)
		{
			// Appends the managed thread id and a ":POOL" marker, e.g. "load (Thread:7):POOL", so
			// marshaling problems show in traces.
			message += string.Format(" (Thread:{0}){1}", Thread.CurrentThread.ManagedThreadId, Thread.CurrentThread.IsThreadPoolThread ? ":POOL" : "");
			Debug(message);
		}


		public static string GetDescriptionFromEnum(this Enum eValue)
		{
			Type type = eValue.GetType();
			// Assumes the value names a single declared member; a combined flags value or an
			// undefined number gives no member and memInfo[0] throws.
			var memInfo = type.GetMember(eValue.ToString());
			var attributes = memInfo[0].GetCustomAttributes(typeof(DescriptionAttribute), false);
			// Returns an empty string, not null, when the member has no Description attribute.
			return attributes.Length > 0 ? ((DescriptionAttribute)attributes[0]).Description : "";
		}

		#region Invoke
		/// <summary>
		/// Runs the action synchronously on the owning thread, so a caller on a worker thread
		/// blocks until the UI thread has run it.
		/// </summary>
		public static void InvokeIfRequired(this ISynchronizeInvoke obj, MethodInvoker action)
		{
			if (obj.InvokeRequired)
			{
				var args = new object[0];
				obj.Invoke(action, args);
			}
			else
			{
				action();
			}
		}
		/// <summary>
		/// The result crosses Invoke as object and is cast back to T.
		/// </summary>
		public static T InvokeIfRequired<T>(this ISynchronizeInvoke obj, Func<T> action)
		{
			if (obj.InvokeRequired)
			{
				var args = new object[0];
				return (T)obj.Invoke(action, args);
			}
			else
			{
				return action();
			}
		}

		/// <summary>
		/// When marshaling is needed the call returns at once and exceptions surface on the UI
		/// thread; otherwise the action runs inline before returning.
		/// </summary>
		public static void BeginInvokeIfRequired(this ISynchronizeInvoke obj, MethodInvoker action)
		{
			if (obj.InvokeRequired)
			{
				var args = new object[0];
				obj.BeginInvoke(action, args);
			}
			else
			{
				action();
			}
		}
		#endregion

		/// <summary>
		/// Opens the specified file using the XLS app and waits for it to close.
		/// Returned bool indicates if the xls file has been modified or not.
		/// </summary>
		/// <param name="xlsFile"></param>
		/// <returns></returns>
		public static bool EditWithExcel (string xlsFile)
		{
			if (string.IsNullOrEmpty(xlsFile)) throw new ArgumentNullException("EditWithExcel: Excel/Csv file is missing.");
			if (!File.Exists(xlsFile)) throw new FileNotFoundException("EditWithExcel: Excel/Csv file not found: " + xlsFile);
			// The timestamp is taken before launch so any save during the session yields a later
			// value.
			var dt = File.GetLastWriteTime(xlsFile);
			// Process.Start may return null when the file is handed to an already running
			// instance; then there is nothing to wait for and the check runs at once.
			var process = Process.Start(xlsFile);
			if (process != null) process.WaitForExit();
			Thread.Sleep(50);	// wait that date/time field is released
			var dtNew = File.GetLastWriteTime(xlsFile);
			// Only a strictly later write time counts as modified; a save within the file system's
			// time resolution reads as unchanged.
			return dtNew > dt;
		}

		/// <summary>
		/// Opens the specified file using the default application for file extension.
		/// For .css and .txt file notepad is used.
		/// </summary>
		/// <param name="path"></param>
		/// <returns></returns>
		public static bool OpenWithDefaultApplication (string path)
		{
			// Any extension other than .css or .txt is passed to explorer, which opens it with its
			// associated application.
			string exe = "explorer";
			switch (Path.GetExtension(path).ToLowerInvariant())
			{
				case ".css":
				case ".txt":
					exe = @"notepad.exe";
					break;
			}
			using (Process p = new Process())
			{
				p.StartInfo.FileName = exe;
				p.StartInfo.Arguments = "\"" + path + "\"";
				p.Start();
			}
			// Always returns false because it does not wait for the editor to close.
			return false;
		}

		/// <summary>
		/// Opens the specified file using the default application for file extension.
		/// For .css and .txt file notepad is used.
		/// </summary>
		/// <param name="path"></param>
		/// <returns></returns>
		public static bool EditWithDefaultApplication(string path)
		{
			if (string.IsNullOrEmpty(path)) throw new ArgumentNullException("EditWithDefaultApplication: File is missing.");
			if (!File.Exists(path)) throw new FileNotFoundException("EditWithDefaultApplication: File not found: " + path);
			string exe = "explorer";
			var dt = File.GetLastWriteTime(path);
			switch (Path.GetExtension(path).ToLowerInvariant())
			{
				case ".css":
				case ".txt":
					exe = @"notepad.exe";
					break;
			}
			using (Process p = new Process())
			{
				p.StartInfo.FileName = exe == "explorer" ? path : exe;
				p.StartInfo.Arguments = exe == "explorer" ? "" : "\"" + path + "\"";
				p.StartInfo.UseShellExecute = true;
				// Blocks until the launched process exits; a document handed to an already
				// running instance starts no process, so the change check runs at once.
				if (p.Start()) p.WaitForExit();
			}
			var dtNew = File.GetLastWriteTime(path);
			return dtNew > dt;
		}

		/// <summary>
		/// Opens the specified file using notepad.exe regardless of extension
		/// </summary>
		/// <param name="path"></param>
		/// <returns></returns>
		public static bool OpenWithNotepad(string path)
		{
			string exe = @"notepad.exe";
			using (Process p = new Process())
			{
				p.StartInfo.FileName = exe;
				p.StartInfo.Arguments = "\"" + path + "\"";
				p.Start();
			}
			return false;
		}

		public static bool OpenFolderWithExplorer (string path)
		{
			string exe = @"explorer.exe";
			// A trailing backslash makes explorer treat the argument as a folder.
			if (!path.EndsWith("\\")) path += "\\";
			using (Process p = new Process())
			{
				p.StartInfo.FileName = exe;
				p.StartInfo.Arguments = "\"" + path + "\"";
				p.Start();
			}
			return false;
		}

		/// <summary>
		/// Exposes a raw window handle as an owner for Windows Forms dialogs.
		/// </summary>
		public class WindowWrapper : IWin32Window
		{
			private readonly IntPtr _hwnd;

			public WindowWrapper(IntPtr handle)
			{
				_hwnd = handle;
			}

			public IntPtr Handle
			{
				get { return _hwnd; }
			}
		}
	}
}
