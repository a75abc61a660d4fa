using System;
using System.IO;
using System.Security.Principal;
using System.Diagnostics;


namespace SERecordAndPublish
{
	/// <summary>
	/// Summary description for Logger.
	/// This class is a Singleton class. GetInstance() function will return an instance
	/// of this class. 
	/// </summary>
	public sealed class DevLog
	{
		private static volatile DevLog _instance = null;

		// Sync sObj is to lock operations that affect 'static' operations. Used within 'StartLog'
		private static object syncObj = new Object();

		// This is a static var, so only one instance should be available across whole process
		private static StreamWriter LogFileWriter=null;

		// Flag to enable/disable log: -1 not determined, 0 disabled, 1 enabled
		private static int iDevLogFlag=-1;

		// Used to reset the instance & release resources at the end
		private static int iRefCount=0;

		// Stores complete path to the log file
		private static string sLogFilePath="";

        private static string sLogFolderPath=""; 

		/*
		Private CTOR
		Make sure that no one can create 'Logger' objs
		*/
		private DevLog() 
		{
		}

		/*
		DTOR
		Cleanup after destroying. It is not guaranteed that this
		method will be called 
		*/
		~DevLog() 
		{
			Reset();
		}

        public static void SetLogFolder(string strFolder)
        {
            sLogFolderPath = strFolder;
        }
        
       public static DevLog GetInstance()
		{
			iRefCount++;

			if (_instance == null)
			{
				lock(syncObj)
				{
					if(_instance==null)
					{
						_instance = new DevLog();
					}
				}
			}
			return _instance;
		}
		
		// release the resources once the last reference has ended logging
		private void ResetInstance()
		{
			iRefCount--;
			if (0 == iRefCount)
			{
				Reset();
			}
		}

		/*
		reset all the static vars to starting 
		*/
		private static void Reset()
		{
			if (LogFileWriter!=null)
			{
				LogFileWriter.Close(); 
				LogFileWriter = null;
			}

			iDevLogFlag = -1; 
			iRefCount =0;
			sLogFilePath="";
		}

		/// <summary>
		/// This function must be called at the beginning of different methods that need to be logged
		/// </summary>
		/// <param name="sMethodName"> Name of the method which begins here. Pass "" if you don't know
		///	the method. If the string is non-zero length, that is used as method name  </param>
		/// <returns> 'DevLog' handle to be used for calling rest of the 'DevLog' functions </returns>
		public static DevLog StartLog(string sMethodName)
		{
			DevLog OurLog=GetInstance();
	
			if (sMethodName.Equals(""))
			{
				sMethodName= "Unknown";
			}

			OurLog.WriteLog("{0}{1}{2}{3}", "************* ",
						 "Started logging for the method " ,
						 sMethodName,
						 " *************\r\n\r\n");
			
			return OurLog;
		}

		/// <summary>
		/// This function must be called at the end of the different methods that are being logged.
		/// Either this, or 'WriteLog' ( or both  ) should be called atleast once after calling 'StartLog'
		/// </summary>
		public void EndLog(string sMethodName )
		{

			if (sMethodName.Equals(""))
			{
				sMethodName= "Unknown";
			}
			WriteLog("{0}{1}{2}{3}", "************* ",
				"Completed logging for the method " ,
				sMethodName,
				" *************\r\n\r\n");
			ResetInstance(); 
		}
		/// <summary>
		/// This function writes the information passed as 'sFormat' into the log file
		/// </summary>
		/// <param name="sFormat"> Different values that need to be logged same as 'printf'</param>
		/// <param name="args"> Values of the different items that need to be formatted </param>
		public void WriteLog(string sFormat, params object[] args)
		{
			if (-1 == iDevLogFlag)
			{
				GetDevLogFlag();
			}

			if ((0 != iDevLogFlag) && (1 == iDevLogFlag))
			{
				WriteFormattedString(sFormat, args);
			}
		}

		private static void WriteFormattedString(string sFormat, params object[] args)
		{
			try
			{
				lock(syncObj)
				{
					if (null==LogFileWriter)
					{
                        //Get the file Writer
                        GetLogFileWriter();

                        //Check for it's Existence
                        if (LogFileWriter == null)
                        {
                            throw new System.InvalidOperationException(
                                "LogFileWriter was not obtained");
                        }
                    }

					WindowsIdentity LoggedInUser = WindowsIdentity.GetCurrent();
					LogFileWriter.WriteLine() ;
					LogFileWriter.WriteLine() ;

					DateTime CurrDateTime = DateTime.Now; 
					LogFileWriter.Write("{0} {1}/{2}/{3} ({4}:{5}:{6}:{7}) ", 
						LoggedInUser.Name,
						CurrDateTime.Month, 
						CurrDateTime.Day,
						CurrDateTime.Year, 
						CurrDateTime.Hour,
						CurrDateTime.Minute,
						CurrDateTime.Second,
						CurrDateTime.Millisecond);

					LogFileWriter.Write(sFormat,args);
					LogFileWriter.Flush();
				}
			}
			catch (Exception ExceptObj )
			{
				if  (null != LogFileWriter)
				{
					LogFileWriter.WriteLine("Logging generated an exception :{0}", ExceptObj.Message);
				}
			}
		}
		
		#region "Helper Functions"
		
		/*
		Logging is enabled only if the log file writer could be obtained.
		*/
		private static void GetDevLogFlag()
		{
			GetLogFileWriter();
			if (LogFileWriter == null)
			{
				iDevLogFlag = 0;
				return;
			}
			iDevLogFlag = 1;
		}
		// Builds the log file path from the log folder and the process id
		// and opens the log file for appending.
		private static void GetLogFileWriter()
		{
			try
			{
				lock(syncObj)
				{
					if (sLogFilePath.Equals(""))
					{
						string sLogSvcPath="";
						string sLogFileName ="";

						// locate & get the log file path
						sLogFilePath = ReadLogFolderPathFromLogInfoFile();
						sLogSvcPath = sLogFilePath;
						
						if (!sLogFilePath.Equals(""))
						{
							if ((sLogFilePath.LastIndexOf('\\'))+1 != sLogFilePath.Length)
							{
								sLogFileName = "\\SERecordAndPublishLog_";
								sLogFileName = sLogFileName + Process.GetCurrentProcess().Id;
								sLogFileName = sLogFileName + ".txt";
							}
							else
							{
								sLogFileName = "SERecordAndPublishLog_";
								sLogFileName = sLogFileName + Process.GetCurrentProcess().Id;
								sLogFileName = sLogFileName + ".txt";
							}
							sLogFilePath = sLogFilePath + sLogFileName;
							LogFileWriter = new StreamWriter(sLogFilePath,true); //true - to append
						}
					}
				}
			}
			catch (Exception)
			{
				LogFileWriter=null;
			}
		}


        /*
        *  Function :  ReadLogFolderPathFromLogInfoFile
        *  
        *  returns string - log folder path set through 'SetLogFolder'
        */ 
        private static string ReadLogFolderPathFromLogInfoFile()
        {
            return sLogFolderPath;
        }

		#endregion 

	}

}
