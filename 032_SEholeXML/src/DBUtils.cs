/*
 * Reads an output folder and a standard name from the command line, starts a COM server from its
 * ProgID, and makes sure the right module is loaded for that standard. It then writes an embedded
 * script to a temp file, loads it and calls its export function, and hands the returned object
 * array to XMLToXlsxConv for writing. Argument checks run first, and any failure sets helpflag,
 * which prints the help text and exits. The static application field is shared by Main and
 * LoadAndExecuteScript, so InitApplication must run before the script is loaded.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

    namespace SEholeXML
{
    class DBUtils
    {
        /// <summary>
        /// Holds the COM server instance, which is null until Main calls InitApplication.
        /// </summary>
        static object application = null;

        private static object InitApplication()
        {
            return Activator.CreateInstance(SolidEdgeHost.Activation.GetTypeFromProgID("CoCreate.OsdmServer"));
        }
        /// <summary>
        /// Calls the server's SendCommand method late-bound with one string and returns the raw
        /// result, which callers cast to bool or object[].
        /// </summary>
        private static object SendCommand(object application, string str)
        {
            return application.GetType().InvokeMember("SendCommand", BindingFlags.InvokeMethod,
                                                      Type.DefaultBinder,
                                                      application,
                                                      new object[] { str });
        }

        /// <summary>
        /// These are the accepted standards, matched against the lowercased standard argument.
        /// </summary>
        static HashSet<string> m_hsStandards = new HashSet<string>() { "metric", "din", "ansi", "british", "machining_inch", "machining_metric" };
        static void Main(string[] args)
        {


            // The value " " means no standard was given, and it stays " " with a single argument
            // because the standard is taken only from a last argument at an index above zero.
            string standard = " ";
            string strFormat = "";

            string excelPath = "";
            int helpflag = 0;
            for (int i = 0; i != args.Length; i++)
            {
                var arg = args[i];
                if (arg == "/?")
                {
                    helpflag = 1;
                    break;
                }
                else
                {
                    // Any argument containing a backslash (or a slash) is taken as the output folder,
                    // and a trailing separator is ensured so file names can be appended, e.g.
                    // "C:\out" becomes "C:\out\".
                    if (arg.Contains("\\") || arg.Contains("/"))
                    {
                        if (arg.EndsWith("\\") || arg.EndsWith("/"))
                        {
                            excelPath = arg;
                        }
                        else
                        {
                            excelPath = arg + "\\";
                        }
                    }

                    // For example, the arguments "C:\out" "din" give excelPath "C:\out\" and
                    // standard "din".
                    if ((i > 0) && (i == args.Length - 1))
                    {
                        standard = arg;
                    }
                }
            }

            if (standard == " " || excelPath == "")
            {
                System.Console.WriteLine("Please enter correct arguments ");
                helpflag = 1;

            }

            // This sets helpflag when the folder does not exist, including when excelPath is still
            // empty.
            getExcelPathExist(ref excelPath, ref helpflag);

            if (!m_hsStandards.Contains(standard.ToLower()))
            {
                helpflag = 1;
                System.Console.WriteLine("Please enter correct standard ");
            }

            if (helpflag == 1)
            {
                System.Console.WriteLine(SEholeXML.Resource1.HelpString);
                return;
            }
            try
            {
                System.Console.WriteLine("Please wait..");
                application = InitApplication();

                string std = standard.ToLower();
                // The two machining standards load a separate module, while every other standard
                // needs the part library active and activates it when the check returns false.
                if ((std != "machining_inch") && (std != "machining_metric"))
                {
                    if (!(bool)SendCommand(application, @"(oli:sd-module-active-p ""PART_LIBRARY"")"))
                    {
                        if (!(bool)SendCommand(application, "(STARTUP::ACTIVATE-PART-LIBRARY)"))
                        {
                            System.Console.WriteLine("Cannot load PartLibrary.");
                            return;
                        }
                    }
                }
                else
                {
                    if (!(bool)SendCommand(application, @"(LISP::LOAD ""CadCamAdapter"")"))
                    {
                        System.Console.WriteLine("Cannot load Machining module.");
                        return;
                    }
                }
                // This is null when the script could not be loaded.
                object[] arrayDataObjReadLine = LoadAndExecuteScript(std);

                string strBlType = " ";
                strFormat = "CreoED";
                XMLToXlsxConv.ConvertHolesToXlsxFile(ref strBlType, arrayDataObjReadLine, ref standard, ref excelPath, ref strFormat);
                System.Console.WriteLine("Completed Successfully");
            }

            catch (Exception ex)
            {
                var hr = ex.HResult;
                System.Console.WriteLine(Resource1.HelpString);
            }
        }

        /// <summary>
        /// Writes the embedded script bytes to a temp file, loads that file into the server, and
        /// runs the export for the given lowercased standard. It returns the server's object[]
        /// result, or null when the load command reports false. The temp file is deleted in both
        /// branches.
        /// </summary>
        public static object[] LoadAndExecuteScript(string standard)
        {
            string strScriptPath = Path.GetTempFileName();

            File.WriteAllBytes(strScriptPath, SEholeXML.Resource1.ExportThreadTables);

           
            // The path is put into a command string, so backslashes become forward slashes, e.g.
            // "C:\Temp\tmp1.tmp" becomes "C:/Temp/tmp1.tmp".
            strScriptPath = strScriptPath.Replace("\\", "/");
            strScriptPath = strScriptPath.Replace("file:/", "");
            if ((bool)SendCommand(application, "(load \"" + strScriptPath + "\")"))
            {
                string sExportThreadTableString = "(ExportThreadTables::ExportTable \"" + standard + "\")";
                object[] objDataArray = (object[])SendCommand(application, sExportThreadTableString);
                File.Delete(strScriptPath);
                return objDataArray;
            }
            else
            {
                if (File.Exists(strScriptPath))
                {
                    File.Delete(strScriptPath);
                }
                return null;
            }


        }

        /// <summary>
        /// This only raises helpflag and never clears it, so an earlier failure still shows help.
        /// </summary>
        public static void getExcelPathExist(ref string excelPath, ref int helpflag)
        {
            if (!Directory.Exists(excelPath))
            {
                helpflag = 1;
            }
        }
    }
}
