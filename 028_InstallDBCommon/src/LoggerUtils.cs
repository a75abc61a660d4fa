using System;
using System.IO;
using System.Text;

namespace InstallDBCommon
{
   /// <summary>
   /// The error log of the install-DB programs: one line per message, "date time message", in a
   /// text file beside the program.
   /// </summary>
   public static class LoggerUtils
   {
      private static string _logPath;
      private static string _source = "";

      public static string LogPath { get { return _logPath; } }

      public static void Init(Type owner, string logFileName)
      {
         _source = owner == null ? "" : owner.Namespace;
         _logPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, logFileName);
      }

      /// <summary>Appends the message; with toConsole it is also written to the console.</summary>
      public static void WriteLog(string message, bool toConsole)
      {
         string line = DateTime.Now.ToString(Constants.ERR_LOG_DATETIME_FORMAT) + " " + message;
         if (toConsole) Console.WriteLine(message);
         if (_logPath == null) return;
         try
         {
            File.AppendAllText(_logPath, line + Environment.NewLine, new UTF8Encoding(false));
         }
         catch (Exception) { }
      }
   }
}
