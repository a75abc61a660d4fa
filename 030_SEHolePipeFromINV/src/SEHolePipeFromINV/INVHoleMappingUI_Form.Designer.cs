using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;

namespace SEHolePipeFromINV
{
    public partial class INVHoleMappingUI_Form : System.Windows.Forms.Form
    {
       
        public static string iniFIlePath = "";
      


        public INVHoleMappingUI_Form()
        {
            InitializeComponent();
        }
        
        //Event handler on Click of the OK button of the INI File Path Form
        private void btn_OKINI_Click(object sender, EventArgs e)
        {
            WriteDatabaseNamesToINI();
            Close();
        }
        //Function getIniPathExist to build the INI file path
        //Function to pick the INI file from the SE installation path
        public void getIniPathExist (ref String iniFIlePath)
        {
            //To Load the SE installation directory
            Type seInstalldata = SolidEdgeHost.Activation.GetTypeFromProgID("SolidEdge.InstallData");
            dynamic installData = Activator.CreateInstance(seInstalldata);
            String seInstallDataPath = installData.GetInstalledPath();
            //Function to pick the INI file in the SE installation path - Starts
            string[] splitSeInstalldataPath = seInstallDataPath.Split('\\', '/');
            string finalString = null;
            List<string> arr = new List<string>();
            for (int i = 0; i < splitSeInstalldataPath.Length - 1; i++)
            {
                string strstr = Convert.ToString(splitSeInstalldataPath[i], System.Globalization.CultureInfo.InvariantCulture);
                if (!string.IsNullOrEmpty(strstr))
                {
                    arr.Add(strstr);
                }
            }
            // A path from the root ("/…" off Windows) keeps its leading separator.
            finalString = (seInstallDataPath.StartsWith("/") ? "\\" : "") + string.Join("\\", arr.ToArray());
            arr.Clear();
            arr = null;
            //Function to pick the INI file in the SE installation path - Ends
            iniFIlePath = finalString + "\\Preferences\\Translators\\Inventor2SE.ini";
        }
        //File Load Event of the Hole mapping
        //Function to read data from INI file and load in the Form of the Hole Mapping    
        private void INVHoleMappingUI_Form_Load(object sender, EventArgs e)
        {
            //Load event to pick up the values of each field from the INI file for Hole mapping
            //If the Hole Database mapping is empty the values are read from the INI file, otherwise from the mapping
            //first block of code in function is to look up to the directory where SE is installed and then generates the file path
            getIniPathExist(ref iniFIlePath);
            INIReadWrite_class write = new INIReadWrite_class(iniFIlePath);

            if (iniFIlePath.EndsWith("Inventor2SE.ini"))
            {
                //Read Values of all the fields from the INI file
                if (!DBUtils.mapDataBaseNames.Any<KeyValuePair<string, string>>())
                {
                    string ANSIUnifiedScrewThreads = write.Read("Hole Table mapping", "ANSIUnifiedScrewThreads");
                    txt_ANSIUnifiedScrewThreads.Text = ANSIUnifiedScrewThreads;

                    string ANSIMetricMProfile = write.Read("Hole Table mapping", "ANSIMetricMProfile");
                    txt_ANSIMetricMProfile.Text = ANSIMetricMProfile;

                    string ISOMetricprofile = write.Read("Hole Table mapping", "ISOMetricprofile");
                    txt_ISOMetricprofile.Text = ISOMetricprofile;

                    string ISOMetricTrapezoidalThreads = write.Read("Hole Table mapping", "ISOMetricTrapezoidalThreads");
                    txt_ISOMetricTrapezoidalThreads.Text = ISOMetricTrapezoidalThreads;

                    string NPTforPVCPipeandFitting = write.Read("Hole Table mapping", "NPTforPVCPipeandFitting");
                    txt_NPTforPVCPipeandFitting.Text = NPTforPVCPipeandFitting;

                    string NPT = write.Read("Hole Table mapping", "NPT");
                    txt_NPT.Text = NPT;

                    string ISOPipeThreads = write.Read("Hole Table mapping", "ISOPipeThreads");
                    txt_ISOPipeThreads.Text = ISOPipeThreads;

                    string ISOTaperInternal = write.Read("Hole Table mapping", "ISOTaperInternal");
                    txt_ISOTaperInternal.Text = ISOTaperInternal;

                    string JISPipeThreads = write.Read("Hole Table mapping", "JISPipeThreads");
                    txt_JISPipeThreads.Text = JISPipeThreads;

                    string JISTaperInternal = write.Read("Hole Table mapping", "JISTaperInternal");
                    txt_JISTaperInternal.Text = JISTaperInternal;

                    string DINTaper = write.Read("Hole Table mapping", "DINTaper");
                    txt_DINTaper.Text = DINTaper;

                    string DINPipeTaperInternal = write.Read("Hole Table mapping", "DINPipeTaperInternal");
                    txt_DINPipeTaperInternal.Text = DINPipeTaperInternal;

                    string DINPipeThreads = write.Read("Hole Table mapping", "DINPipeThreads");
                    txt_DINPipeThreads.Text = DINPipeThreads;

                    string BSPPipeThreads = write.Read("Hole Table mapping", "BSPPipeThreads");
                    txt_BSPPipeThreads.Text = BSPPipeThreads;

                    string BSPTaperInternal = write.Read("Hole Table mapping", "BSPTaperInternal");
                    txt_BSPTaperInternal.Text = BSPTaperInternal;

                    string GBMetricprofile = write.Read("Hole Table mapping", "GBMetricprofile");
                    txt_GBMetricprofile.Text = GBMetricprofile;

                    string GBPipeThreadswithoutseal = write.Read("Hole Table mapping", "GBPipeThreadswithoutseal");
                    txt_GBPipeThreadswithoutseal.Text = GBPipeThreadswithoutseal;

                    string AFBMAStandardLocknuts = write.Read("Hole Table mapping", "AFBMAStandardLocknuts");
                    txt_AFBMAStandardLocknuts.Text = AFBMAStandardLocknuts;

                    string DIN = write.Read("Hole Table mapping", "DIN");
                    txt_DIN.Text = DIN;

                    string ISO = write.Read("Hole Table mapping", "ISO");
                    txt_ISO.Text = ISO;

                    string JIS = write.Read("Hole Table mapping", "JIS");
                    txt_JIS.Text = JIS;

                    string GOST = write.Read("Hole Table mapping", "GOST");
                    txt_GOST.Text = GOST;

                }
                else
                {
                    string ANSIUnifiedScrewThreads = DBUtils.mapDataBaseNames["ANSI Unified Screw Threads"];
                    txt_ANSIUnifiedScrewThreads.Text = ANSIUnifiedScrewThreads;

                    string ANSIMetricMProfile = DBUtils.mapDataBaseNames["ANSI Metric M Profile"];
                    txt_ANSIMetricMProfile.Text = ANSIMetricMProfile;

                    string ISOMetricprofile = DBUtils.mapDataBaseNames["ISO Metric profile"];
                    txt_ISOMetricprofile.Text = ISOMetricprofile;

                    string ISOMetricTrapezoidalThreads = DBUtils.mapDataBaseNames["ISO Metric Trapezoidal Threads"];
                    txt_ISOMetricTrapezoidalThreads.Text = ISOMetricTrapezoidalThreads;

                    string NPTforPVCPipeandFitting = DBUtils.mapDataBaseNames["NPT for PVC Pipe and Fitting"];
                    txt_NPTforPVCPipeandFitting.Text = NPTforPVCPipeandFitting;

                    string NPT = DBUtils.mapDataBaseNames["NPT"];
                    txt_NPT.Text = NPT;

                    string ISOPipeThreads = DBUtils.mapDataBaseNames["ISO Pipe Threads"];
                    txt_ISOPipeThreads.Text = ISOPipeThreads;

                    string ISOTaperInternal = DBUtils.mapDataBaseNames["ISO Taper Internal"];
                    txt_ISOTaperInternal.Text = ISOTaperInternal;

                    string JISPipeThreads = DBUtils.mapDataBaseNames["JIS Pipe Threads"];
                    txt_JISPipeThreads.Text = JISPipeThreads;

                    string JISTaperInternal = DBUtils.mapDataBaseNames["JIS Taper Internal"];
                    txt_JISTaperInternal.Text = JISTaperInternal;

                    string DINTaper = DBUtils.mapDataBaseNames["Din Taper"];
                    txt_DINTaper.Text = DINTaper;

                    string DINPipeTaperInternal = DBUtils.mapDataBaseNames["DIN Pipe Taper Internal"];
                    txt_DINPipeTaperInternal.Text = DINPipeTaperInternal;

                    string DINPipeThreads = DBUtils.mapDataBaseNames["DIN Pipe Threads"];
                    txt_DINPipeThreads.Text = DINPipeThreads;

                    string BSPPipeThreads = DBUtils.mapDataBaseNames["BSP Pipe Threads"];
                    txt_BSPPipeThreads.Text = BSPPipeThreads;

                    string BSPTaperInternal = DBUtils.mapDataBaseNames["BSP Taper Internal"];
                    txt_BSPTaperInternal.Text = BSPTaperInternal;

                    string GBMetricprofile = DBUtils.mapDataBaseNames["GB Metric profile"];
                    txt_GBMetricprofile.Text = GBMetricprofile;

                    string GBPipeThreadswithoutseal = DBUtils.mapDataBaseNames["GB Pipe Threads without seal"];
                    txt_GBPipeThreadswithoutseal.Text = GBPipeThreadswithoutseal;

                    string AFBMAStandardLocknuts = DBUtils.mapDataBaseNames["AFBMA Standard Locknuts"];
                    txt_AFBMAStandardLocknuts.Text = AFBMAStandardLocknuts;

                    string DIN = DBUtils.mapDataBaseNames["DIN"];
                    txt_DIN.Text = DIN;

                    string ISO = DBUtils.mapDataBaseNames["ISO"];
                    txt_ISO.Text = ISO;

                    string JIS = DBUtils.mapDataBaseNames["JIS"];
                    txt_JIS.Text = JIS;

                    string GOST = DBUtils.mapDataBaseNames["GOST"];
                    txt_GOST.Text = GOST;
                }
                WriteDatabaseNamesToINI();
            }
            else
            {
                MessageBox.Show(Resources.strInvIniFile, Resources.strMessageTitle, MessageBoxButtons.OK);
            }
        }
        //Function to write Hole Table to the INI file
        //This function reads the data from the form elements and writes in the ini file
        public void WriteDatabaseNamesToINI()
        {
            btn_OKINI.UseMnemonic = true;
            getIniPathExist( ref iniFIlePath);
            FileInfo fileInfoGeneratedIni = new FileInfo(iniFIlePath);
            if (fileInfoGeneratedIni.IsReadOnly)
            {
                MessageBox.Show(Resources.strINIReadOnly, Resources.strHoleMappingTitle, MessageBoxButtons.OK);
                return;
            }
            INIReadWrite_class write = new INIReadWrite_class(iniFIlePath);

            if (iniFIlePath.EndsWith("Inventor2SE.ini"))//if its a inventor to SE ini check for all the values
            {

                write.Write("Hole Table mapping", "ANSIUnifiedScrewThreads", txt_ANSIUnifiedScrewThreads.Text);
                //Check on the Hole Database variable to update the values if mapping is found
                if (DBUtils.mapDataBaseNames.ContainsKey("ANSI Unified Screw Threads"))
                {
                    DBUtils.mapDataBaseNames["ANSI Unified Screw Threads"] = txt_ANSIUnifiedScrewThreads.Text;
                }

                write.Write("Hole Table mapping", "ANSIMetricMProfile", txt_ANSIMetricMProfile.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("ANSI Metric M Profile"))
                {
                    DBUtils.mapDataBaseNames["ANSI Metric M Profile"] = txt_ANSIMetricMProfile.Text;
                }

                write.Write("Hole Table mapping", "ISOMetricprofile", txt_ISOMetricprofile.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("ISO Metric profile"))
                {
                    DBUtils.mapDataBaseNames["ISO Metric profile"] = txt_ISOMetricprofile.Text;
                }

                write.Write("Hole Table mapping", "ISOMetricTrapezoidalThreads", txt_ISOMetricTrapezoidalThreads.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("ISO Metric Trapezoidal Threads"))
                {
                    DBUtils.mapDataBaseNames["ISO Metric Trapezoidal Threads"] = txt_ISOMetricTrapezoidalThreads.Text;
                }

                write.Write("Hole Table mapping", "NPTforPVCPipeandFitting", txt_NPTforPVCPipeandFitting.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("NPT for PVC Pipe and Fitting"))
                {
                    DBUtils.mapDataBaseNames["NPT for PVC Pipe and Fitting"] = txt_NPTforPVCPipeandFitting.Text;
                }

                write.Write("Hole Table mapping", "NPT", txt_NPT.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("NPT"))
                {
                    DBUtils.mapDataBaseNames["NPT"] = txt_NPT.Text;
                }

                write.Write("Hole Table mapping", "ISOPipeThreads", txt_ISOPipeThreads.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("ISO Pipe Threads"))
                {
                    DBUtils.mapDataBaseNames["ISO Pipe Threads"] = txt_ISOPipeThreads.Text;
                }


                write.Write("Hole Table mapping", "ISOTaperInternal", txt_ISOTaperInternal.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("ISO Taper Internal"))
                {
                    DBUtils.mapDataBaseNames["ISO Taper Internal"] = txt_ISOTaperInternal.Text;
                }

                write.Write("Hole Table mapping", "JISPipeThreads", txt_JISPipeThreads.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("JIS Pipe Threads"))
                {
                    DBUtils.mapDataBaseNames["JIS Pipe Threads"] = txt_JISPipeThreads.Text;
                }


                write.Write("Hole Table mapping", "JISTaperInternal", txt_JISTaperInternal.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("JIS Taper Internal"))
                {
                    DBUtils.mapDataBaseNames["JIS Taper Internal"] = txt_JISTaperInternal.Text;
                }

                write.Write("Hole Table mapping", "DINTaper", txt_DINTaper.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("Din Taper"))
                {
                    DBUtils.mapDataBaseNames["Din Taper"] = txt_DINTaper.Text;
                }

                write.Write("Hole Table mapping", "DINPipeTaperInternal", txt_DINPipeTaperInternal.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("DIN Pipe Taper Internal"))
                {
                    DBUtils.mapDataBaseNames["DIN Pipe Taper Internal"] = txt_DINPipeTaperInternal.Text;
                }

                write.Write("Hole Table mapping", "DINPipeThreads", txt_DINPipeThreads.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("DIN Pipe Threads"))
                {
                    DBUtils.mapDataBaseNames["DIN Pipe Threads"] = txt_DINPipeThreads.Text;
                }

                write.Write("Hole Table mapping", "BSPPipeThreads", txt_BSPPipeThreads.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("BSP Pipe Threads"))
                {
                    DBUtils.mapDataBaseNames["BSP Pipe Threads"] = txt_BSPPipeThreads.Text;
                }


                write.Write("Hole Table mapping", "BSPTaperInternal", txt_BSPTaperInternal.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("BSP Taper Internal"))
                {
                    DBUtils.mapDataBaseNames["BSP Taper Internal"] = txt_BSPTaperInternal.Text;
                }

                write.Write("Hole Table mapping", "GBMetricprofile", txt_GBMetricprofile.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("GB Metric profile"))
                {
                    DBUtils.mapDataBaseNames["GB Metric profile"] = txt_GBMetricprofile.Text;
                }


                write.Write("Hole Table mapping", "GBPipeThreadswithoutseal", txt_GBPipeThreadswithoutseal.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("GB Pipe Threads without seal"))
                {
                    DBUtils.mapDataBaseNames["GB Pipe Threads without seal"] = txt_GBPipeThreadswithoutseal.Text;
                }

                write.Write("Hole Table mapping", "AFBMAStandardLocknuts", txt_AFBMAStandardLocknuts.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("AFBMA Standard Locknuts"))
                {
                    DBUtils.mapDataBaseNames["AFBMA Standard Locknuts"] = txt_AFBMAStandardLocknuts.Text;
                }

                write.Write("Hole Table mapping", "DIN", txt_DIN.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("DIN"))
                {
                    DBUtils.mapDataBaseNames["DIN"] = txt_DIN.Text;
                }

                write.Write("Hole Table mapping", "ISO", txt_ISO.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("ISO"))
                {
                    DBUtils.mapDataBaseNames["ISO"] = txt_ISO.Text;
                }

                write.Write("Hole Table mapping", "JIS", txt_JIS.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("JIS"))
                {
                    DBUtils.mapDataBaseNames["JIS"] = txt_JIS.Text;
                }

                write.Write("Hole Table mapping", "GOST", txt_GOST.Text);
                if (DBUtils.mapDataBaseNames.ContainsKey("GOST"))
                {
                    DBUtils.mapDataBaseNames["GOST"] = txt_GOST.Text;
                }
            }
            else
            {
                MessageBox.Show(Resources.strInvIniFile, Resources.strMessageTitle, MessageBoxButtons.OK);
                return;
            }
        }
    }
}
