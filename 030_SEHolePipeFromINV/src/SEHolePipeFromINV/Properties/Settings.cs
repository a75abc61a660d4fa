/*
 * Holds per-user paths and a first-run flag through ApplicationSettingsBase. Each property reads
 * and writes its value by name through the base indexer. Default hands every caller the same
 * instance, so a value set in one place is seen everywhere. Storing the values in user.config
 * takes a Save on that instance.
 */
namespace SEHolePipeFromINV.Properties
{
    using System.Configuration;

    /// <summary>
    /// The paths of the dialog's last run (user.config); IsFirstRun stays true until a run saved them.
    /// </summary>
    internal sealed partial class Settings : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized makes the shared instance lock around each access, so several threads can
        /// use Default together.
        /// </summary>
        private static Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool IsFirstRun
        {
            get { return (bool)this["IsFirstRun"]; }
            set { this["IsFirstRun"] = value; }
        }

        /// <summary>
        /// Until a value is saved, the paths are empty strings, not null.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string HOLE_DB_SE_PATH
        {
            get { return (string)this["HOLE_DB_SE_PATH"]; }
            set { this["HOLE_DB_SE_PATH"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string HOLE_DB_INV_PATH
        {
            get { return (string)this["HOLE_DB_INV_PATH"]; }
            set { this["HOLE_DB_INV_PATH"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string HOLE_DB_INCHTEMP_PATH
        {
            get { return (string)this["HOLE_DB_INCHTEMP_PATH"]; }
            set { this["HOLE_DB_INCHTEMP_PATH"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string HOLE_DB_METRICTEMP_PATH
        {
            get { return (string)this["HOLE_DB_METRICTEMP_PATH"]; }
            set { this["HOLE_DB_METRICTEMP_PATH"] = value; }
        }
    }
}
