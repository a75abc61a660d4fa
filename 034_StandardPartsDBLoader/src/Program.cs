using CADTeam.Common;
using InstallDBCommon;
using BRIDAVEX.Utilities;

using System;
using System.Collections.Generic;

using BRIDAVEX.Base;
using BRIDAVEX.Base.Catalog;
using BRIDAVEX.Base.DB;
using BRIDAVEX.Base.Licensing;
using BRIDAVEX.Base.PipingMachineryAppCatalog;
using BRIDAVEX.Document;

namespace StandardPartsDBLoader
{
   class Program
   {
      internal static LicenseClient _lic = null;

      // Return codes:
      // 1 -> transformation OK
      // 10 -> database created OK

      // -(PARAMS_ERR) is required command line arguments missing
      const int ERR_PARAMS = -1;
      // -(LANGUAGE_ERR) is language argument parse error
      const int ERR_LANGUAGE = -2;
      // -(LANGUAGE_VALID_ERR) is language argument not valid
      const int ERR_LANGUAGE_VALID = -3;
      // -(CATEGORY_VALID_ERR) fail to convert category argument to int
      const int ERR_CATEGORY_VALID = -4;
      // -(NORM_VALID_ERR) fail to convert norm argument to int
      const int ERR_NORM_VALID = -5;

      // -(CHECK_ERR) is Check license error
      const int CHECK_ERR = -10;
      // DB already exist
      const int CHECK_DB_EXIST = -11;
      // Error on storing updated settings
      const int CHECK_SETTINGS_UPDATE = -12;

      // -(LICENSE_ERR) is license error
      const int ERR_LICENSE = -100;

      // -(GENERAL_ERR) is general error
      const int ERR_GENERAL = -1000;

      static int Main(string[] args)
      {
         string errorMessage = null;
         string checkErr = null;

         try
         {
            LoggerUtils.Init(typeof(Program), "StandardPartsDBLoaderErrLog.txt");

            switch (args.Length)
            {
               case 1:
                  // args[0] empty : This command line is used to test DB is empty (only Settings tbale exist)
                  // Return -(CHECK_ERR) if Check has failed.
                  // Return 0 if DB is empty
                  if (string.Compare(args[0], "empty", true) == 0)
                  {
                     if (!ConnectToStdParts(out checkErr))
                        throw new TransformException(checkErr);
                     // Any non-empty DB reports CHECK_ERR, not a separate code, so callers must
                     // treat anything other than 0 as "not empty".
                     return (DBUtils.IsDbEmpty() ? 0 : CHECK_ERR);
                  }
                  // A single argument other than "empty", or two arguments with a first word other
                  // than "create", falls through to ERR_PARAMS.
                  break;

               case 2:
                  // args[0] create : Create STD parti DB with pipes and channels (QuickLoader)
                  // args[1] : DB name
                  if (string.Compare(args[0], "create", true) == 0)
                  {
                     if (!ConnectToStdParts(out checkErr))
                        throw new TransformException(checkErr);

                     try
                     {
                        // DB make sure database is ON
                        if (!DBCreator.IsServerOn(Settings.DBServer, Settings.DBServerUser, Settings.DBServerPwd))
                           return (ERR_LICENSE);

                        // DB make sure database dont exist
                        if (DBCreator.IsDBExist(Settings.DBServer, "xse221_", args[1], Settings.DBServerUser, Settings.DBServerPwd))
                           return (CHECK_DB_EXIST);

                        //  DB, create new database and set it defualt, create tables with nessesery schema information
                        DBCreator.ConnectDB(Settings.DBServer, args[1], Settings.DBServerUser, Settings.DBServerPwd, (I_PropArray)Cache.StdProperties, Settings.TargetPlatform, false);

                        //  update settings from global settings
                        Settings.DBName = args[1];

                        if (Settings.SaveSettings())
                           return (10);

                        return (CHECK_SETTINGS_UPDATE);
                     }
                     catch (DBCannotConnectException ex)
                     {
                        // Connection failures during creation map to ERR_LICENSE, other failures
                        // to ERR_GENERAL.
                        errorMessage = ex.Message;
                        return ERR_LICENSE;
                     }
                     catch (MultiLangException ex)
                     {
                        errorMessage = ex.Message;
                        return ERR_GENERAL;
                     }
                     catch (Exception ex)
                     {
                        errorMessage = ex.Message;
                        return ERR_GENERAL;
                     }
                  }
                  break;

               case 3:
                  // Start db loading.

                  // program arguments:
                  // arg[0] language - valid values[1-14]
                  // arg[1] catalogue - valid values:
                  //                    Machinery    [MACHINERY]; Machinery items Description
                  //                    Piping       [PIPING];   Piping & Hvac items Description
                  //
                  // arg[2] norm - comma separated norm names
                  // Example: DBLoader.exe 2 MACHINERY ISO


                  int lang;
                  if (!(int.TryParse(args[0], out lang)))
                  {
                     errorMessage = Singleton<LRS>.Instance["dblLanguageArgumentParse", "#Language argument cannot be parsed."];
                     return ERR_LANGUAGE;
                  }

                  // check range
                  if (lang < 1 || lang > 14)
                  {
                     errorMessage = String.Format(Singleton<LRS>.Instance["dblLanguageArgumentValue", "#Provided language command line argument value '{0}' is not valid."], lang);
                     return (ERR_LANGUAGE_VALID);
                  }

                  List<int> catItems = null;
                  CATALOGUES category;
                  // Matching is case-insensitive because the argument is upper-cased first, so
                  // "piping" and "Piping" both match.
                  if (Enum.TryParse<CATALOGUES>(args[1].ToUpper(), out category))
                  {
                     // A parsed value that is neither MACHINERY nor PIPING leaves catItems null
                     // and still continues to loading.
                     switch (category)
                     {
                        case CATALOGUES.MACHINERY:
                           //To Load machinery
                           catItems = new List<int>(Constants.MachineryCatalogItems);
                           break;
                        case CATALOGUES.PIPING:
                           //To Load Piping types
                           catItems = new List<int>(Constants.PipingCatalogItems);
                           break;
                     }
                  }
                  else
                  {
                     errorMessage = Singleton<LRS>.Instance["dblCatalogueArgumentValue", "#Category command line argument value is not valid."];
                     return ERR_CATEGORY_VALID;
                  }

                  List<int> normIds = null;
                  string[] s = args[2].Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                  // RemoveEmptyEntries means an argument of only commas, such as ",,", gives an
                  // empty array and fails here.
                  if (s != null && s.Length > 0)
                  {
                     foreach (var normName in s)
                     {
                        // Enum.Parse throws on an unknown norm name, so a bad name lands in the
                        // general catch and yields ERR_GENERAL rather than ERR_NORM_VALID.
                        var normId = (int)Enum.Parse(typeof(ID_NORMS), normName.ToUpper(), true);
                        // A name that parses can still be a plain number such as "99", which
                        // Enum.Parse accepts; only defined values are kept.
                        if (Enum.IsDefined(typeof(ID_NORMS), normId))
                        {
                           if (normIds == null)
                           {
                              normIds = new List<int>();
                           }
                           normIds.Add(normId);
                        }
                     }
                  }
                  else
                  {
                     // normIds stays null when no name survives the IsDefined filter, and that
                     // null is passed on to the loader as is.
                     errorMessage = Singleton<LRS>.Instance["dblNormArgumentValue", "#Norm command line argument value is not valid."];
                     return ERR_NORM_VALID;
                  }

                  // Check license is valid
                  if (!ConnectToStdParts(out checkErr))
                     throw new TransformException(checkErr);

                  // The named local instance must exist before the install DB connection test and
                  // the load that read from it.
                  Executive.LocalDbSupport.CreateNamedInstanceST();
                  DBUtils.TestInstallDbByNameAndDefaultPathConnection();
                  DBUtils.LoadStandardPartsDbFromInstallDb(lang, Settings.StandardFolder, catItems, normIds);

                  LoggerUtils.WriteLog(Singleton<LRS>.Instance["dblDBConversionOK", "DB Conversion done OK."], true);
                  return 1;
            }

            errorMessage = Singleton<LRS>.Instance["dblRequiredArgumentsMissing", "#Required command line arguments missing."];
            return (ERR_PARAMS);
         }
         catch (TransformException ex) { errorMessage = "QuickDBLoaderException:" + Environment.NewLine + ex.Message; return ERR_LICENSE; }
         catch (Exception ex) { errorMessage = ex.Message; return ERR_GENERAL; }
         finally
         {
            // Only paths that set errorMessage are logged; the "empty" check and the create
            // success path return without a message, so nothing is written for them.
            if (!String.IsNullOrEmpty(errorMessage))
               LoggerUtils.WriteLog(errorMessage, true);

            try
            {
               // Runs after every path, including the early returns and the ones taken before
               // ConnectToStdParts ever ran, so _lic can still be null here; the empty catch keeps
               // a release failure from replacing the result code.
               _lic.ReleaseLicense();
            }
            catch { }
         }
      }

      /// <summary>
      /// Connect to standard parts
      /// </summary>
      static bool ConnectToStdParts(out string checkErr)
      {
         // Initialised so callers always have a non-null message, even when the CAD version check
         // fails and leaves it empty.
         checkErr = String.Empty;

         Core.CommonInit();

         // Check CAD version
         if (!AppStarter.CheckCADVersion(true))
            return false;

         // Stored in the static field so Main's finally block can release it on every path.
         _lic = new LicenseClient();
         
         // Check Catalogues Licence
         try
         {
            //License check for building one Machinery & Piping catalog from catalogue info
            if (_lic.CatLicInfo(true).Length == 0)
               throw new Exception("No valid license for DordeTix Standard Parts catalogues.");
         }
         catch (Exception)
         {
            checkErr = Singleton<LRS>.Instance["strLicNotValidRegistration", "#<strLicNotValidRegistration>"];
            return false;
         }

         // Do this check.
         if (!AppStarter.StartCheck(_lic, true, true, "Quick DB Loader"))
         {
            checkErr = Singleton<LRS>.Instance["strIniQuickDbLoaderFailed", "#<strIniQuickDbLoaderFailed>"];
            return false;
         }

         return true;
      }
   }

}
