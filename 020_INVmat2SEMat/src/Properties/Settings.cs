/*
 * Keeps the dialog's last Solid Edge and Inventor material paths and a first-run flag as per-user
 * settings. Default gives the single shared instance.
 */
namespace INVmat2SEMat.Properties
{
    using System.Configuration;

    /// <summary>
    /// The user's last paths of the dialog (user.config); IsFirstRun stays true until a run saved them.
    /// </summary>
    internal sealed partial class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized wraps the instance so that every caller of Default shares one thread-safe
        /// settings object.
        /// </summary>
        private static Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>
        /// This is true until a run stores false and saves the settings; the two paths start empty.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool IsFirstRun
        {
            get { return (bool)this["IsFirstRun"]; }
            set { this["IsFirstRun"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string MATERIAL_DB_SE_PATH
        {
            get { return (string)this["MATERIAL_DB_SE_PATH"]; }
            set { this["MATERIAL_DB_SE_PATH"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string MATERIAL_DB_INV_PATH
        {
            get { return (string)this["MATERIAL_DB_INV_PATH"]; }
            set { this["MATERIAL_DB_INV_PATH"] = value; }
        }
    }
}
