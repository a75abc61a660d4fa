namespace SERecordAndPublish.Properties
{
    /// <summary>
    /// The component's settings. User scope (kept per user; the config folder the host passes to
    /// InitSECOMComponent is their SettingsKey): KeepMeSignedIn, RefreshToken (encrypted, base64) and
    /// UpgradeRequired. Application scope (the host program's .config may set them): the sign-in
    /// addresses, whose defaults are the service's own.
    /// </summary>
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool KeepMeSignedIn
        {
            get { return ((bool)(this["KeepMeSignedIn"])); }
            set { this["KeepMeSignedIn"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string RefreshToken
        {
            get { return ((string)(this["RefreshToken"])); }
            set { this["RefreshToken"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool UpgradeRequired
        {
            get { return ((bool)(this["UpgradeRequired"])); }
            set { this["UpgradeRequired"] = value; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://accounts.google.com/o/oauth2/auth")]
        public string AuthorizationUrl
        {
            get { return ((string)(this["AuthorizationUrl"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://accounts.google.com/o/oauth2/v2/auth")]
        public string AuthorizationEndpoint
        {
            get { return ((string)(this["AuthorizationEndpoint"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.googleapis.com/oauth2/v4/token")]
        public string TokenEndpoint
        {
            get { return ((string)(this["TokenEndpoint"])); }
        }
    }
}
