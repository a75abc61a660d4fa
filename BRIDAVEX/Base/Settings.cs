// BRIDAVEX.Base: the product settings, machine settings, common helpers and logs.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using BRIDAVEX.Base.Licensing;

namespace BRIDAVEX.Base
{
   /// <summary>
   /// The product settings, kept in settings.xml in the settings folder (environment variable
   /// BRIDAVEX_SETTINGS, else ~/.config/BRIDAVEX). DBServer names where the databases are: on this
   /// machine a folder that holds the SQLite database files.
   /// </summary>
   public static class Settings
   {
      /// <summary>
      /// Load parses TargetPlatform by member name, ignoring case, and SaveSettings writes the name
      /// with ToString(). Renaming a member makes files that hold the old name fail to parse.
      /// </summary>
      public enum eTargetPlatform
      {
         LOCAL = 0,
         TEAMCENTER = 1,
         TEAMCENTERandEdS = 2,
         SHAREPOINT = 3
      }

      /// <summary>
      /// LoadSettings maps its checks onto these values. A missing folder gives NO_SMAP_INSTALLED;
      /// otherwise the Load result gives OK or ERROR.
      /// </summary>
      public enum LOAD_SETTINGS_RESULT
      {
         OK = 0,
         NO_SMAP_INSTALLED = 1,
         NO_LICENSE = 2,
         ERROR = 3
      }

      /// <summary>
      /// Computed on every read, so Load and SaveSettings follow the current BRIDAVEX_SETTINGS
      /// value. When the variable is unset or empty, the folder falls back to .config/BRIDAVEX
      /// under the user profile.
      /// </summary>
      public static string SettingsFolder
      {
         get
         {
            string f = Environment.GetEnvironmentVariable("BRIDAVEX_SETTINGS");
            if (string.IsNullOrEmpty(f))
               f = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".config", "BRIDAVEX");
            return f;
         }
      }

      public static string SettingsFile { get { return Path.Combine(SettingsFolder, "settings.xml"); } }

      /// <summary>
      /// These fields are the settings held in memory. Load overwrites them from the file,
      /// SaveSettings writes them back, and callers may change them directly in between.
      /// </summary>
      public static string DBServer = "";
      public static string DBServerUser = "";
      public static string DBServerPwd = "";
      public static string DBName = "";
      public static string StandardFolder = "";
      public static string UtilFolder = "";
      public static eTargetPlatform TargetPlatform = eTargetPlatform.LOCAL;
      public static string AddToolString = "";
      public static bool UseSMAP6InSE;
      public static bool HideAdminToolsInSTART;

      private static bool _loaded;

      /// <summary>
      /// Runs Load before any member of Settings is first used, so the fields already hold the
      /// file's values or their defaults. Load catches failures in reading and parsing the file.
      /// </summary>
      static Settings() { Load(); }

      /// <summary>Reads settings.xml; a missing file leaves the defaults.</summary>
      public static bool Load()
      {
         // Reset first, so the db subfolder is both the value kept when the file is missing and
         // the fallback for the DBServer element. On a missing file every other field keeps its
         // current value.
         DBServer = Path.Combine(SettingsFolder, "db");
         try
         {
            if (!File.Exists(SettingsFile)) return false;
            XElement r = XDocument.Load(SettingsFile).Root;
            // Returns the element text, or d when the element is absent; casting a null XElement
            // to string gives null. A present but empty element gives "", not d.
            Func<string, string, string> s = (n, d) => (string)r.Element(n) ?? d;
            DBServer = s("DBServer", DBServer);
            DBServerUser = s("DBServerUser", "");
            DBServerPwd = s("DBServerPwd", "");
            DBName = s("DBName", "");
            StandardFolder = s("StandardFolder", "");
            UtilFolder = s("UtilFolder", "");
            // "teamcenter" parses to TEAMCENTER. An unknown name, or a bool text other than True
            // or False, throws and Load returns false. Fields assigned before that point keep
            // their new values, and later ones keep their old values.
            TargetPlatform = (eTargetPlatform)Enum.Parse(typeof(eTargetPlatform), s("TargetPlatform", "LOCAL"), true);
            AddToolString = s("AddToolString", "");
            UseSMAP6InSE = bool.Parse(s("UseSMAP6InSE", "False"));
            HideAdminToolsInSTART = bool.Parse(s("HideAdminToolsInSTART", "False"));
            _loaded = true;
            return true;
         }
         catch (Exception)
         {
            return false;
         }
      }

      /// <summary>Loads the settings of a product installation; it needs a licence client that names the install folder.</summary>
      public static LOAD_SETTINGS_RESULT LoadSettings(LicenseClient lic, bool showMessages, int product)
      {
         // Returns NO_SMAP_INSTALLED when lic is null, names no folder, or names a folder that
         // does not exist. Otherwise a missing or unparsable settings file gives ERROR.
         if (lic == null || string.IsNullOrEmpty(lic.SMAPFolder) || !Directory.Exists(lic.SMAPFolder))
            return LOAD_SETTINGS_RESULT.NO_SMAP_INSTALLED;
         return Load() ? LOAD_SETTINGS_RESULT.OK : LOAD_SETTINGS_RESULT.ERROR;
      }

      public static bool SaveSettings()
      {
         try
         {
            // Creates the folder and its parents when absent, so the first save on a new machine
            // works. The element names written here must match those Load reads. Bools are written
            // as "true" or "false", which bool.Parse accepts.
            Directory.CreateDirectory(SettingsFolder);
            new XDocument(new XElement("settings",
               new XElement("DBServer", DBServer),
               new XElement("DBServerUser", DBServerUser),
               new XElement("DBServerPwd", DBServerPwd),
               new XElement("DBName", DBName),
               new XElement("StandardFolder", StandardFolder),
               new XElement("UtilFolder", UtilFolder),
               new XElement("TargetPlatform", TargetPlatform.ToString()),
               new XElement("AddToolString", AddToolString),
               new XElement("UseSMAP6InSE", UseSMAP6InSE),
               new XElement("HideAdminToolsInSTART", HideAdminToolsInSTART))).Save(SettingsFile);
            return true;
         }
         catch (Exception)
         {
            // Any IO or XML failure ends up here, and the file may not have been written.
            return false;
         }
      }
   }

   /// <summary>Machine settings under HKLM\SOFTWARE\RenvoLia.NET\SMAP (Mono keeps the registry in files).</summary>
   public static class RegServer
   {
      /// <summary>
      /// GetMachineTopSetting reads values directly in this key. SaveMachineSetting writes into a
      /// section subkey of it, so GetMachineTopSetting does not read back a value saved there.
      /// </summary>
      private const string ROOT = @"SOFTWARE\RenvoLia.NET\SMAP";

      public static string GetMachineTopSetting(string name, string defaultValue)
      {
         try
         {
            using (var k = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ROOT))
            {
               // A missing key (OpenSubKey returns null) or a missing value gives defaultValue. A
               // numeric value comes back as text, for example 5 as "5".
               object v = k == null ? null : k.GetValue(name);
               return v == null ? defaultValue : Convert.ToString(v);
            }
         }
         catch (Exception)
         {
            return defaultValue;
         }
      }

      public static void SaveMachineSetting(string section, string name, object value)
      {
         // CreateSubKey opens the key or creates it. The value is always stored as a string, and
         // exceptions such as missing rights reach the caller.
         using (var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(ROOT + "\\" + section))
            k.SetValue(name, Convert.ToString(value));
      }
   }

   public static class Core
   {
      private static bool _initDone;

      /// <summary>Loads the settings once per process.</summary>
      public static void CommonInit()
      {
         // The first call to Settings.Load runs the static constructor, which already loads once,
         // so this first call reads the file a second time. Later calls return at once.
         if (_initDone) return;
         Settings.Load();
         _initDone = true;
      }

      private static bool IsUnder(string path, string folder)
      {
         if (string.IsNullOrEmpty(folder) || string.IsNullOrEmpty(path)) return false;
         // Both paths use backslashes, and the folder gets one trailing separator, so C:\Std
         // matches C:\Std\a.par but not C:\Standard\a.par. The second test accepts the folder
         // itself. Case is ignored, and an empty setting gives false.
         string f = folder.Replace('/', '\\').TrimEnd('\\') + "\\";
         return path.Replace('/', '\\').StartsWith(f, StringComparison.OrdinalIgnoreCase)
            || string.Equals(path.Replace('/', '\\').TrimEnd('\\'), f.TrimEnd('\\'), StringComparison.OrdinalIgnoreCase);
      }

      public static bool IsStdFolder(string path) { return IsUnder(path, Settings.StandardFolder); }
      public static bool IsInUtilFolder(string path) { return IsUnder(path, Settings.UtilFolder); }
      public static bool IsInSMAPflds(string path) { return IsStdFolder(path) || IsInUtilFolder(path); }

      /// <summary>Every document attribute.</summary>
      public static DOCATTRIB[] DocAll { get { return (DOCATTRIB[])Enum.GetValues(typeof(DOCATTRIB)); } }

      /// <summary>The handle of an open window of this program with that caption; zero when there is none.</summary>
      public static IntPtr FindWindow(string caption)
      {
         // ToList copies OpenForms before the loop. The first form of this process whose caption
         // matches exactly wins.
         foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
            if (f.Text == caption) return f.Handle;
         return IntPtr.Zero;
      }

      /// <summary>Hands the message to the window's WndProc, at once (synchronized) or through its message queue.</summary>
      public static void SendMessage(IntPtr hWnd, int msg, int wParam, int lParam, bool synchronized)
      {
         // FromHandle returns null for a handle that is not a control of this process, and the
         // message is then dropped.
         Control c = Control.FromHandle(hWnd);
         if (c == null) return;
         // WndProc is protected, so it is found by reflection. Invoke runs it on the control's UI
         // thread and waits; BeginInvoke queues it and returns at once.
         MethodInfo wndProc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic);
         Action send = () =>
         {
            object m = Message.Create(hWnd, msg, new IntPtr(wParam), new IntPtr(lParam));
            wndProc.Invoke(c, new[] { m });
         };
         if (synchronized) c.Invoke(send); else c.BeginInvoke(send);
      }
   }

   /// <summary>A log: lines, two-column rows and separators.</summary>
   public abstract class xLog : IDisposable
   {
      public abstract void Log(string text);
      public abstract void Log(string what1, string what2, bool highlight);
      public abstract void RowSeparator();
      public virtual void Dispose() { }
   }

   public class TXTLog : xLog
   {
      private readonly StreamWriter _w;
      /// <summary>
      /// Opens in append mode, writing UTF-8 without a BOM. Each Log call flushes, so every line is
      /// on disk when the call returns.
      /// </summary>
      public TXTLog(string path) { _w = new StreamWriter(path, true, new UTF8Encoding(false)); }
      public override void Log(string text) { _w.WriteLine(text); _w.Flush(); }
      /// <summary>
      /// A highlighted row starts with "! " and any other row with two spaces, so the columns line
      /// up. A tab separates the two values.
      /// </summary>
      public override void Log(string what1, string what2, bool highlight) { Log((highlight ? "! " : "  ") + what1 + "\t" + what2); }
      public override void RowSeparator() { Log(new string('-', 60)); }
      public override void Dispose() { _w.Dispose(); }
   }

   public class HTMLLogger : xLog
   {
      private readonly StreamWriter _w;
      public HTMLLogger(string path, string header)
      {
         // Overwrites the file and writes the header once, opening a table. Dispose writes the
         // closing tags, so the HTML is complete only after Dispose.
         _w = new StreamWriter(path, false, new UTF8Encoding(false));
         _w.WriteLine("<html><head><meta charset=\"utf-8\"><title>" + Enc(header) + "</title></head><body><h3>" + Enc(header) + "</h3><table>");
      }
      private static string Enc(string s) { return System.Net.WebUtility.HtmlEncode(s ?? ""); }
      public override void Log(string text) { _w.WriteLine("<tr><td colspan=\"2\">" + Enc(text) + "</td></tr>"); _w.Flush(); }
      public override void Log(string what1, string what2, bool highlight)
      {
         _w.WriteLine("<tr" + (highlight ? " style=\"color:red\"" : "") + "><td>" + Enc(what1) + "</td><td>" + Enc(what2) + "</td></tr>");
         _w.Flush();
      }
      /// <summary>
      /// Unlike Log, this does not flush, so the row reaches the file with the next Log call or
      /// with Dispose.
      /// </summary>
      public override void RowSeparator() { _w.WriteLine("<tr><td colspan=\"2\"><hr/></td></tr>"); }
      public override void Dispose() { _w.WriteLine("</table></body></html>"); _w.Dispose(); }
   }

   /// <summary>Collects messages of one job.</summary>
   public class LogMan
   {
      /// <summary>
      /// ProductName is read once, when the type is initialised, and is used as the message box
      /// caption.
      /// </summary>
      public static string strApp = Application.ProductName;
      public readonly List<string> Messages = new List<string>();
      public bool bCriticalMessageBox;
      /// <summary>
      /// Every message is kept. A box appears only when the message is critical and
      /// bCriticalMessageBox is set.
      /// </summary>
      public virtual void Log(string message, bool critical)
      {
         Messages.Add(message);
         if (critical && bCriticalMessageBox) MessageBox.Show(message, strApp, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
   }

   public class MemoryLogMan : LogMan { }

   /// <summary>A log that keeps nothing.</summary>
   public class EmptyLogMan : LogMan
   {
      public EmptyLogMan(bool critical) { bCriticalMessageBox = critical; }
      /// <summary>
      /// Discards every message, critical ones included, so this log neither keeps messages nor
      /// shows a box.
      /// </summary>
      public override void Log(string message, bool critical) { }
   }

   public static class SharedLogBase
   {
      /// <summary>
      /// A public field that holds a MemoryLogMan, which callers may replace.
      /// </summary>
      public static LogMan lm = new MemoryLogMan();
   }
}
