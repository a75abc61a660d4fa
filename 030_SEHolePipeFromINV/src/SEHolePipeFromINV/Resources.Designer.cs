namespace SEHolePipeFromINV
{
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// The messages of the migration and its dialogs (Resources.resx; satellites under resdlls\&lt;LCID&gt;).
    /// </summary>
    internal class Resources
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("SEHolePipeFromINV.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string strMessageTitle
        {
            get { return ResourceManager.GetString("strMessageTitle", resourceCulture); }
        }

        internal static string strHoleMappingTitle
        {
            get { return ResourceManager.GetString("strHoleMappingTitle", resourceCulture); }
        }

        internal static string str_InvExlFilePath
        {
            get { return ResourceManager.GetString("str_InvExlFilePath", resourceCulture); }
        }

        internal static string str_InvFolderPath
        {
            get { return ResourceManager.GetString("str_InvFolderPath", resourceCulture); }
        }

        internal static string str_SEExlFilePath
        {
            get { return ResourceManager.GetString("str_SEExlFilePath", resourceCulture); }
        }

        internal static string str_SEFolderPath
        {
            get { return ResourceManager.GetString("str_SEFolderPath", resourceCulture); }
        }

        internal static string strOfficeInstall
        {
            get { return ResourceManager.GetString("strOfficeInstall", resourceCulture); }
        }

        internal static string strFileError
        {
            get { return ResourceManager.GetString("strFileError", resourceCulture); }
        }

        internal static string strSelFolder
        {
            get { return ResourceManager.GetString("strSelFolder", resourceCulture); }
        }

        internal static string strOpenFile
        {
            get { return ResourceManager.GetString("strOpenFile", resourceCulture); }
        }

        internal static string strInchTempFilePath
        {
            get { return ResourceManager.GetString("strInchTempFilePath", resourceCulture); }
        }

        internal static string strMetricTempFilePath
        {
            get { return ResourceManager.GetString("strMetricTempFilePath", resourceCulture); }
        }

        internal static string strMsgInchTemp
        {
            get { return ResourceManager.GetString("strMsgInchTemp", resourceCulture); }
        }

        internal static string strMsgMetricTemp
        {
            get { return ResourceManager.GetString("strMsgMetricTemp", resourceCulture); }
        }

        internal static string strFillMigratedPath
        {
            get { return ResourceManager.GetString("strFillMigratedPath", resourceCulture); }
        }

        internal static string strCleaThreadFolderLoc
        {
            get { return ResourceManager.GetString("strCleaThreadFolderLoc", resourceCulture); }
        }

        internal static string strMigCompleted
        {
            get { return ResourceManager.GetString("strMigCompleted", resourceCulture); }
        }

        internal static string strMsg_SolidEdgeNotStarted
        {
            get { return ResourceManager.GetString("strMsg_SolidEdgeNotStarted", resourceCulture); }
        }

        internal static string strMsg_INVNotStarted
        {
            get { return ResourceManager.GetString("strMsg_INVNotStarted", resourceCulture); }
        }

        internal static string strInvIniFile
        {
            get { return ResourceManager.GetString("strInvIniFile", resourceCulture); }
        }

        internal static string strINIReadOnly
        {
            get { return ResourceManager.GetString("strINIReadOnly", resourceCulture); }
        }
    }
}
