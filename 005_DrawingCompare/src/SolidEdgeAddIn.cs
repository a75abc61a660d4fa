using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;
using SolidEdge.Framework.Interop;

namespace DrawingCompare
{
    /// <summary>
    /// The ProgId and Guid identify the add-in to COM and the registry keys written by Register;
    /// changing either means registering again.
    /// </summary>
    [ComVisible(true)]
    [ProgId("SolidEdge.AddIn.DrawingCompare")]
    [Guid("F9195FE9-399A-4B78-B5D6-75A46C34A5F1")]
    public class SolidEdgeAddIn : ISolidEdgeAddIn, ISEAddInEvents
    {
        /// <summary>
        /// Same value is registered with the ribbon button and checked in OnCommand, so all three
        /// must stay in step.
        /// </summary>
        private readonly int m_commandID = 1100011;
        // This object can be used to call functions on the host (Solid Edge)
        private Application m_application;
        // The add-in object is 'this' object.
        // This object can be used to get the addIn's current Ribbon ID
        // this object can also be used to set the addIn's current Ribbon ID
        private ISEAddInEx m_addInEx;

        /// <summary>
        /// resource assembly of the addIn.
        /// </summary>
        private Assembly m_resourceAssembly;

        /// <summary>
        /// connection points with their cookies
        /// </summary>
        private Dictionary<IConnectionPoint, int> m_connectionPointDictionary = new Dictionary<IConnectionPoint, int>();

        /// <summary>
        /// Resolve Addin references, try locating satellite DLLs in subdirectories from neutral culture to the destination culture.
        /// </summary>
        static SolidEdgeAddIn()
        {
            // Registered in the static constructor so it is in place before any localized resource
            // lookup can fail to find the satellite assembly.
            AppDomain.CurrentDomain.AssemblyResolve += ResolveAssembly;
        }

        /// <summary>
        /// Individual assembly resolve implementation, for RESX only
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        private static Assembly ResolveAssembly(object sender, ResolveEventArgs args)
        {
            // Satellite folders are found relative to the add-in's own assembly, not the host
            // process directory.
            string pathDLL = Assembly.GetAssembly(typeof(DrawingCompareForm)).Location;
            string dirDLL = Path.GetDirectoryName(pathDLL);
            string fileDLL = Path.GetFileNameWithoutExtension(pathDLL);

            var assemblyName = new AssemblyName(args.Name);
            Assembly assembly = null;
            // Only this add-in's resource assembly is handled; returning null for every other name
            // leaves the default resolution in place.
            if (assemblyName.Name.Equals("DrawingCompare.resources"))
            {
                int decVal = Globals.DefaultLangID;
                // The LCID becomes a four-digit lowercase hex folder name, for example 1033 gives
                // "0409" and 1031 gives "0407".
                string hexaVal = decVal.ToString("x4");
                string possiblePath = dirDLL + @"\resdlls\";
                possiblePath += hexaVal;
                possiblePath += "\\" + fileDLL + ".resources.dll";
                bool bLoaded = true;
                try
                {
                    // Expected file: resdlls\0409\DrawingCompare.resources.dll next to the add-in.
                    assembly = Assembly.LoadFrom(possiblePath);
                }
                catch (FileNotFoundException)
                {
                    bLoaded = false;
                }

                // Falls back to the neutral culture folder, for example 9 gives "0009"; if that is
                // missing too, null is returned and the default resources are used.
                if (!bLoaded)
                {
                    decVal = Globals.DefaultNeutralLangID;
                    hexaVal = decVal.ToString("x4");
                    possiblePath = dirDLL + @"\resdlls\";
                    possiblePath += hexaVal;
                    possiblePath += "\\" + fileDLL + ".resources.dll";
                    bLoaded = true;
                    try
                    {
                        assembly = Assembly.LoadFrom(possiblePath);
                    }
                    catch (FileNotFoundException)
                    {
                        bLoaded = false;
                    }
                }
            }

            return assembly;
        }

        // Called when Solid Edge loads the AddIn.
        public void OnConnection(
            object Application,
            SeConnectMode ConnectMode,
            AddIn AddInInstance)
        {
            // Save reference.
            this.m_application = (SolidEdge.Framework.Interop.Application)Application;

            this.m_addInEx = (ISEAddInEx)AddInInstance;
            // Kept for localization lookups; the resolver above still loads the satellite DLLs by
            // path.
            m_resourceAssembly = System.Reflection.Assembly.GetExecutingAssembly(); // try to localize the addIn

            // The add-in is hidden at first; SetAddInInfoEx later supplies what the ribbon shows.
            this.m_addInEx.Visible = false;
            HookEvents(this.m_addInEx, typeof(ISEAddInEvents).GUID);

            // The locale must be set before the neutral ID is derived from it, and both before any
            // resource string is loaded from a satellite assembly.
            Globals.DefaultLangID = getSolidEdgeLocale();
            var cI = new CultureInfo(Globals.DefaultLangID); // full specific culture
            // Sets the UI culture so Properties.Resources returns strings in the host language.
            System.Threading.Thread.CurrentThread.CurrentUICulture = cI; // to force SE effect
            // Parent of a specific culture is its neutral culture, for example en-US gives en.
            CultureInfo ncI = cI.Parent; // neutral culture
            Globals.DefaultNeutralLangID = ncI.LCID;
        }

        /// <summary>
        /// Called once per environment; the button strings and command IDs are registered every
        /// time, the command bar button only on the first call.
        /// </summary>
        public void OnConnectToEnvironment(
            /* [in]  */ string EnvCatID,
            /* [in]  */ object pEnvironmentDispatch,
            /* [in]  */ bool first)
        {
            Array arrayButtonStrings = Array.CreateInstance(typeof(string), 1);
            Array arrayCommandIDs = Array.CreateInstance(typeof(int), 1);

            // The host reads one newline-separated string per button: command ID, label,
            // description and text, in that order.
            string buttonString = string.Format("{0}\n{1}\n{2}\n{3}",
                                                m_commandID,
                                                Properties.Resources.addinButtonLabel,
                                                Properties.Resources.addinButtonDescription,
                                                Properties.Resources.addinButtonText);

            arrayButtonStrings.SetValue(buttonString, 0);
            arrayCommandIDs.SetValue(m_commandID, 0);
            int categoryPageID = -1;

            this.m_addInEx.SetAddInInfoEx(
                Assembly.GetExecutingAssembly().Location,
                EnvCatID,
                Properties.Resources.addinCategoryName, // name shown in the Ribbon Bar
                categoryPageID,
                -1,
                -1,
                -1,
                // Number of buttons on this tab
                arrayButtonStrings.Length,
                // RGS Description of button
                ref arrayButtonStrings,
                ref arrayCommandIDs); // Buttons command IDs


            // Adding the command bar button again on later connections could create duplicates, so
            // it is only done the first time.
            if (first)
            {
                CommandBarButton buttonCommand = this.m_addInEx.AddCommandBarButton(
                    EnvCatID,
                    Properties.Resources.addinCommandBarName,
                    m_commandID);

                buttonCommand.Style = SeButtonStyle.seButtonIconAndCaptionBelow;
            }
        }

        // Called when Solid Edge unloads the AddIn.
        public void OnDisconnection(SeDisconnectMode DisconnectMode)
        {
            // Releases every connection point advised in HookEvents so the host no longer calls
            // into this object after unloading.
            UnhookAllEvents();
        }

        /// <summary>
        /// Empty entry point for building the project; the host creates the add-in through COM.
        /// </summary>
        public static void Main()
        {
        }

        // Called by the addIn's button.
        public void OnCommand(int CommandID)
        {
            Console.WriteLine();
            Console.WriteLine("CommandLine: {0}", System.Environment.CommandLine);

            // Only the command registered by this add-in opens the comparison dialog; other IDs
            // are ignored.
            if (CommandID == m_commandID)
            {
                var form = new DrawingCompareForm(m_application);
                // Modal, so the user cannot change the drawings while they are compared.
                form.ShowDialog();
            }
        }

        // Give Help Infomation
        public void OnCommandHelp(
            int hFrameWnd,
            int HelpCommandID,
            int CommandID)
        {
            // The message ID is registered by name, so every process asking for the same name gets
            // the same value.
            uint WM_COEDITHELP = HelpUtil.RegisterWindowMessage("JContextHelpByHelpID");
            // Posted to the host main window asking it to show context help; the result is not
            // checked.
            bool result = HelpUtil.PostMessage(new System.Runtime.InteropServices.HandleRef(m_application, new IntPtr(m_application.hWnd)), WM_COEDITHELP, IntPtr.Zero, IntPtr.Zero);
        }

        // Gives Update UI Info to VBA and others
        public void OnCommandUpdateUI(
            int CommandID, // ID of button requesting info
            ref int CommandFlags, // Button flags see Commands Constants
            out string MenuItemText, // Menu text showing on right-click
            ref int BitmapID) // for command line icon
        {
            MenuItemText = string.Empty;
        }

        /// <summary>
        /// Hook up an event sink to a COM object's events.
        /// </summary>
        private void HookEvents(object eventSource, Guid eventGuid)
        {
            // Throws InvalidCastException if the source does not support connection points.
            var connectionPointContainer = (IConnectionPointContainer)eventSource;

            IConnectionPoint connectionPoint = null;
            int dwCookie = 0;

            connectionPointContainer.FindConnectionPoint(ref eventGuid, out connectionPoint);

            if (connectionPoint != null)
            {
                // The cookie is needed to Unadvise later, so it is stored together with its
                // connection point.
                connectionPoint.Advise(this, out dwCookie);

                // Use a generic collection
                this.m_connectionPointDictionary.Add(connectionPoint, dwCookie);
            }
        }

        /// <summary>
        /// Disconnects all connection points in the dictionary.
        /// </summary>
        private void UnhookAllEvents()
        {
            Dictionary<IConnectionPoint, int>.Enumerator enumerator =
                m_connectionPointDictionary.GetEnumerator();
            // The Unadvise calls run before Clear; clearing first would lose the cookies.
            while (enumerator.MoveNext())
                enumerator.Current.Key.Unadvise(enumerator.Current.Value);

            this.m_connectionPointDictionary.Clear();
        }

        private int getSolidEdgeLocale()
        {
            bool bLocaleReadFailed = false;

            // Stays 1033 (en-US) if the host leaves the value unchanged.
            object currentLocale = 1033; // en-US
            try
            {
                this.m_application.GetGlobalParameter(
                    ApplicationGlobalConstants.seApplicationGlobalDefaultUserLangID,
                    /* out */ ref currentLocale);
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                bLocaleReadFailed = true;
            }

            if (bLocaleReadFailed)
            {
                int neutralLocale = 1033;

                string hKeyName = this.m_application.RegistryPath;
                hKeyName = @"HKEY_LOCAL_MACHINE\" + hKeyName;
                hKeyName += @"\CurrentVersion";
                // The third argument is only the default for a missing value; if the key itself is
                // missing, GetValue returns null and the int cast throws.
                neutralLocale = (int)Microsoft.Win32.Registry.GetValue(hKeyName, "InstalledLanguage", 1033);
                return neutralLocale;
            }

            return (int)currentLocale;
        }

        [ComRegisterFunction]
        public static void Register(Type t)
        {
            // Get the Guid.
            string categoryGuid = string.Format(@"CLSID\{0}", t.GUID.ToString("B"));

            // Keys under HKEY_CLASSES_ROOT\CLSID\{guid} let Solid Edge find the add-in and the
            // environments it loads in: application and Draft.
            using (RegistryKey addInKey = Registry.ClassesRoot.CreateSubKey(categoryGuid))
            {
                // Add implemented categories.
                categoryGuid = string.Format(@"Implemented Categories\{0}", CategoryIDs.CATID_SolidEdgeAddIn);
                addInKey.CreateSubKey(categoryGuid);
                categoryGuid = string.Format(@"Environment Categories\{0}", CategoryIDs.CATID_SEApplication);
                addInKey.CreateSubKey(categoryGuid);
                categoryGuid = string.Format(@"Environment Categories\{0}", CategoryIDs.CATID_SEDraft);
                addInKey.CreateSubKey(categoryGuid);

                // Use this to include a DisplayName in the available AddIns dialog (in SE menu -> AddIns tab) instead of it taking the dll Assembly name on its own
                using (RegistryKey summaryKey = addInKey.CreateSubKey("Summary"))
                {
                    // "409" is the hexadecimal English LCID under which the display name is
                    // stored.
                    summaryKey.SetValue("409", "Compare Drawings");
                }

                // Indicate that the AddIn can be automatically connected when an Environment is activated.
                // 0x1 enable
                // 0x0 disable
                addInKey.SetValue("AutoConnect", 0x1);
                // Default title
                addInKey.SetValue("409", "Compare Drawings");
            }
        }

        [ComUnregisterFunction]
        public static void Unregister(Type t)
        {
            string categoryGuid = String.Format(@"CLSID\{0}", t.GUID.ToString("B"));
            // false means a missing key is not an error, so unregistering twice does not throw.
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(categoryGuid, false);
        }
    }
}
