/*
 * Holds the add-in settings, which come from two stores. Flags, language and license are kept as
 * strings under a per-user registry key, and window layout is kept in an XML file under the
 * roaming application data folder. The constructor loads the registry first and then the XML file,
 * creating that file or migrating it from an older folder when it is missing. Each store has its
 * own write method. Theme and units are never written to either store by this class.
 */
using System;
using System.IO;
using System.Linq;
using Microsoft.Win32;
using GardeFen.BaseAddin;
using GardeFen.Managers;
using GardeFen.DesignConfigAddin.Attributes;


namespace GardeFen.DesignConfigAddin.Models
{
	public class AppSettings
	{
		/// <summary>
		/// Each member carries a lookup key for its display text and a locale id. The registry
		/// stores and reads members by name, so after a rename a stored old name falls back to
		/// English on read.
		/// </summary>
		public enum E_AppLanguage
		{
			[LanguageKey("K_Enum_English")]
			[LocaleId(1033)]
			English,

			[LanguageKey("K_Enum_Italian")]
			[LocaleId(1040)]
			Italian,

			[LanguageKey("K_Enum_Spanish")]
			[LocaleId(1034)]
			Spanish,

			[LanguageKey("K_Enum_German")]
			[LocaleId(1031)]
			German,

			[LanguageKey("K_Enum_French")]
			[LocaleId(1036)]
			French,

			[LanguageKey("K_Enum_Czech")]
			[LocaleId(1029)]
			Czech,

			[LanguageKey("K_Enum_Finnish")]
			[LocaleId(1035)]
			Finnish,

			[LanguageKey("K_Enum_Hungarian")]
			[LocaleId(1038)]
			Hungarian,

			[LanguageKey("K_Enum_Dutch")]
			[LocaleId(1043)]
			Dutch,

			[LanguageKey("K_Enum_Greek")]
			[LocaleId(1032)]
			Greek,

			[LanguageKey("K_Enum_Polish")]
			[LocaleId(1045)]
			Polish,

			[LanguageKey("K_Enum_Portuguese")]
			[LocaleId(1046)]
			Portuguese,

			[LanguageKey("K_Enum_Swedish")]
			[LocaleId(1053)]
			Swedish,

			[LanguageKey("K_Enum_Russian")]
			[LocaleId(1049)]
			Russian,

			[LanguageKey("K_Enum_Korean")]
			[LocaleId(1042)]
			Korean,

			[LanguageKey("K_Enum_Japanese")]
			[LocaleId(1041)]
			Japanese,

			[LanguageKey("K_Enum_ChineseTrad")]
			[LocaleId(1028)]
			Chinese_Trad,

			[LanguageKey("K_Enum_ChineseSmpl")]
			[LocaleId(2052)]
			Chinese_Smpl
		}

		/// <summary>
		/// This path is relative to HKEY_CURRENT_USER. WriteToRegistry builds the same path one
		/// level at a time, so the two must be kept in step.
		/// </summary>
		private const string base_reg_key = @"SOFTWARE\GardeFen\Products\DesignConfig";
		private const string se_reg_key_ui = @"SOFTWARE\Siemens\Solid Edge\Version {0}\UI";

		public UserSettings UserSettings;

		public AILicenseManager.ELicenseType ActiveLicense = AILicenseManager.ELicenseType.basic;

		//language
		public bool LanguageOverride = false;
		public E_AppLanguage LanguageSelected = E_AppLanguage.English;
		public bool LanguageDebug = false;
		public bool LanguageToken = false;

		public bool DarkThemeOverride = false;

		public bool StartWithPlayer = false;

		public bool LockUserInteraction = false;

		public SE_Theme Theme = SE_Theme.Unknown;
		public SE_UOM_Length UOMLength = SE_UOM_Length.Millimeters;
		public SE_UOM_Angle UOMAngle = SE_UOM_Angle.Degrees;

		public AppSettings()
		{
			UserSettings = new UserSettings();

			//for these settings, the registry should be set previously in the installer. so, these settings are managed
			//by the installer and the user is not allowed to change them inside the addin
			ReadFromRegistry();
			ReadFromUserSettings();
		}

		/// <summary>
		/// When the key is absent, every field keeps its prior value. A value stored as a
		/// non-string type makes the cast throw; the exception is shown in a dialog and the
		/// remaining values are not read.
		/// </summary>
		public void ReadFromRegistry()
		{
			RegistryKey key = null;
			try
			{
				key = Registry.CurrentUser.OpenSubKey(base_reg_key, false);
				//if the key doesnt exist it, cancel the procedure
				if (key == null) return;
				// Each value is read as a string, with a default when the name is missing.
				// bool.TryParse ignores case, but an unparseable string sets the field to false
				// rather than keeping its old value.
				bool.TryParse((string)key.GetValue("LanguageOverride", "False"), out LanguageOverride);
				// Enum.TryParse is case-sensitive here, and on failure it sets the field to the
				// enum's zero value, which for this enum is English.
				Enum.TryParse((string)key.GetValue("LanguageSelected", "English"), out LanguageSelected);
				bool.TryParse((string)key.GetValue("LanguageDebug", "False"), out LanguageDebug);
				bool.TryParse((string)key.GetValue("LanguageToken", "False"), out LanguageToken);
				bool.TryParse((string)key.GetValue("DarkThemeOverride", "False"), out DarkThemeOverride);
				bool.TryParse((string)key.GetValue("StartWithPlayer", "False"), out StartWithPlayer);
				bool.TryParse((string)key.GetValue("LockUserInteraction", "False"), out LockUserInteraction);
				Enum.TryParse((string)key.GetValue("ActiveLicense", "basic"), out ActiveLicense);
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(null, ex);
			}
			finally
			{
				if (key != null)
					key.Close();
			}
		}

		public void WriteToRegistry()
		{
			// An unlicensed state is stored as basic. The field itself is changed too, so callers
			// see basic afterwards.
			if (ActiveLicense == AILicenseManager.ELicenseType.unlicensed) ActiveLicense = AILicenseManager.ELicenseType.basic;

			RegistryKey rk_software = null;
			RegistryKey rk_rd = null;
			RegistryKey rk_products = null;
			RegistryKey rk_designconfig = null;
			try
			{
				// CreateSubKey opens an existing key or creates a new one, so this works on the
				// first run and on later ones.
				rk_software = Registry.CurrentUser.OpenSubKey(@"SOFTWARE", true);
				rk_rd = rk_software.CreateSubKey(@"GardeFen", true);
				rk_products = rk_rd.CreateSubKey(@"Products", true);
				rk_designconfig = rk_products.CreateSubKey(@"DesignConfig", true);
				rk_designconfig.SetValue("LanguageOverride", LanguageOverride ? "True" : "False", RegistryValueKind.String);
				rk_designconfig.SetValue("LanguageSelected", LanguageSelected.ToString(), RegistryValueKind.String);
				rk_designconfig.SetValue("LanguageDebug", LanguageDebug ? "True" : "False", RegistryValueKind.String);
				rk_designconfig.SetValue("LanguageToken", LanguageToken ? "True" : "False", RegistryValueKind.String);
				rk_designconfig.SetValue("DarkThemeOverride", DarkThemeOverride ? "True" : "False", RegistryValueKind.String);
				rk_designconfig.SetValue("StartWithPlayer", StartWithPlayer ? "True" : "False", RegistryValueKind.String);
				rk_designconfig.SetValue("LockUserInteraction", LockUserInteraction ? "True" : "False", RegistryValueKind.String);
				rk_designconfig.SetValue("ActiveLicense", ActiveLicense.ToString(), RegistryValueKind.String);
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(null, ex);
			}
			finally
			{
				if (rk_designconfig != null)
					rk_designconfig.Close();
				if (rk_products != null)
					rk_products.Close();
				if (rk_rd != null)
					rk_rd.Close();
				if (rk_software != null)
					rk_software.Close();
			}
		}

		/// <summary>
		/// This method needs no instance. It writes the folder that holds the assembly defining
		/// DataModel.
		/// </summary>
		public static void WriteInstallPathToRegistry()
		{
			//the "SOFTWARE" key is different in a 64bit environment, better to use the "CurrentUser" object
			string assemblyloc = typeof(DataModel).Assembly.Location;
			string installPath = Path.GetDirectoryName(assemblyloc);

			RegistryKey rk_software = null;
			RegistryKey rk_rd = null;
			RegistryKey rk_products = null;
			RegistryKey rk_designconfig = null;

			try
			{
				string existingInstallPath = null;
				rk_designconfig = Registry.CurrentUser.OpenSubKey(base_reg_key, false);
				if (rk_designconfig != null)
				{
					// A missing value reads as an empty string, and a missing key leaves the path
					// null. Either one differs from a real folder path, so the write goes ahead.
					existingInstallPath = (string)rk_designconfig.GetValue("InstallPath", "");
				}
				//the installpath is not changed, so there is no need to write it
				if (existingInstallPath == installPath) return;

				rk_software = Registry.CurrentUser.OpenSubKey(@"SOFTWARE", true);
				rk_rd = rk_software.CreateSubKey(@"GardeFen", true);
				rk_products = rk_rd.CreateSubKey(@"Products", true);
				rk_designconfig = rk_products.CreateSubKey(@"DesignConfig", true);
				rk_designconfig.SetValue("InstallPath", installPath, RegistryValueKind.String);
			}
			catch (Exception ex)
			{
				// Failures here are only logged, while the other two registry methods show a
				// dialog.
				SystemUtil.Debug("WriteInstallPathToRegistry", ex);
			}
			finally
			{
				if (rk_designconfig != null)
					rk_designconfig.Close();
				if (rk_products != null)
					rk_products.Close();
				if (rk_rd != null)
					rk_rd.Close();
				if (rk_software != null)
					rk_software.Close();
			}
		}

		/// <summary>
		/// This is the current settings folder under roaming application data. OldAppDataPath is
		/// the earlier location and is used only as a migration source.
		/// </summary>
		public string SiemensAppDataPath() { 
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), @"Siemens\Solid Edge", "DesignConfig");
        }
        public string OldAppDataPath()
        {
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DesignConfig");
        }
        public string SiemensAppDataFile() 
        {
            return Path.Combine(SiemensAppDataPath(), "DesignConfigSettings.xml");
        }
        public string OldAppDataFile()
        {
            return Path.Combine(OldAppDataPath(), "DesignConfigSettings.xml");
        }

		/// <summary>
		/// Ensures the folder exists. A missing settings file is filled either by copying the old
		/// file, which stays in place, or by writing the current UserSettings. Any deserialize
		/// failure is swallowed and leaves UserSettings unchanged.
		/// </summary>
		public void ReadFromUserSettings()
		{
            if (!Directory.Exists(SiemensAppDataPath()))
            {
                Directory.CreateDirectory(SiemensAppDataPath());
            }

            if (!File.Exists(SiemensAppDataFile()))
            {
                if (File.Exists(OldAppDataFile()))
                {
                    SolidEdgeAddIn.LogDebug($@"Import settings file from {OldAppDataFile()} to {SiemensAppDataFile()}");
                    File.Copy(OldAppDataFile(), SiemensAppDataFile());
                }
                else
                {
                    // When called from the constructor, this writes the defaults set by the
                    // UserSettings constructor.
                    WriteToUserSettings();
                }
            }

            try
            {
                this.UserSettings = XmlUtil.DeSerialize<UserSettings>(SiemensAppDataFile());
            }
            catch (Exception)
            {
            }
            
		}

		public void WriteToUserSettings()
		{
			XmlUtil.Serialize<UserSettings>(this.UserSettings, SiemensAppDataFile());
		}


		/// <summary>
		/// For example, "SEColorThemeOffice 2016 Black" becomes "Office_2016_Black". A name that
		/// still fails to parse sets Theme to the enum's zero value. A null name throws inside the
		/// try and leaves Theme unchanged.
		/// </summary>
		public void SetTheme(string themeName)
		{
			try
			{
				themeName = themeName.Replace(" ", "_").Replace("SEColorTheme", "");
				Enum.TryParse<SE_Theme>(themeName, out Theme);
			}
			catch (Exception)
			{
			}
		}

		public void SetTheme(SE_Theme theme)
		{
			this.Theme = theme;
		}

		/// <summary>
		/// Returns true for either black theme, or whenever DarkThemeOverride is set, whatever the
		/// actual theme is.
		/// </summary>
		public bool IsDarkTheme
		{
			get
			{
				return (Theme == SE_Theme.Office_2016_Black || Theme == SE_Theme.Black) || DarkThemeOverride;
			}
		}

		public void SetUOMLength(SE_UOM_Length lenUnitType)
		{
			this.UOMLength = lenUnitType;
		}

		public void SetUOMAngle(SE_UOM_Angle angUnitType)
		{
			this.UOMAngle = angUnitType;
		}
	}
}
