/*
 * Loads the values of an AppSettings object into a modal dialog, and copies them back and writes
 * them to the registry only when the dialog closes with OK. ShowSettings is the entry point. It
 * builds the form, hides controls depending on language debug mode and on which license tokens are
 * available, shows the dialog, then writes the values back. The license choice takes a separate
 * path. On OK, SetActiveLicense activates the chosen license through the license manager at once
 * and rolls back if that fails. SelectActiveLicense only sets the radio buttons, with _lockEvent
 * keeping the activation path from running.
 */
using GardeFen.DesignConfigAddin.Models;
using GardeFen.DesignConfigAddin.Utils;
using GardeFen.Managers;
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Forms
{
	public partial class FormSettings : Form
	{
		/// <summary>
		/// The object passed to ShowSettings. It is assigned after construction, so the constructor
		/// and Translate must not use it.
		/// </summary>
		AppSettings settings;
		/// <summary>
		/// While true, SetActiveLicense returns at once. SelectActiveLicense raises it so it can
		/// check a radio button without activating a license.
		/// </summary>
		bool _lockEvent = false;

		public FormSettings()
		{
			InitializeComponent();

			// Runs after InitializeComponent, so the translated texts replace the designer texts.
			Translate();

			if (GraphicUtil.IsHighDPI(this))
			{
				UIUtil.ChangeFontSize(this, 1);
			}
		}

		public static  DialogResult ShowSettings(IWin32Window owner, AppSettings settings)
		{
			FormSettings formSettings = new FormSettings();
			formSettings.settings = settings;

			formSettings.StartPosition = FormStartPosition.CenterParent;

			bool isDebug = LanguageManager.LanguageDebugMode();
			bool darkOveridden = false;
			// Outside language debug mode the language group is hidden, the dialog shrinks by its
			// height, and only then is the dark theme checkbox shown. Of the two, exactly one is
			// visible.
			if (!isDebug)
			{
				// Hide lanaguge, as language debug mode is needed 
				formSettings.gbLanguage.Visible = false;
				darkOveridden = true;
				formSettings.Height -= formSettings.gbLanguage.Height;
			}

			// Hide dark theme overridden
			formSettings.chkDarkThemeOverride.Visible = darkOveridden;


			// Language
			formSettings.rbLangAutomatic.Checked = !settings.LanguageOverride;
			formSettings.rbLangOverride.Checked = settings.LanguageOverride;

			// The combo is filled before the saved language is selected, so that the value can be
			// found among the items.
			UIUtil.FillComboWithEnum(formSettings.cbLanguage, typeof(AppSettings.E_AppLanguage), false, false, true);
			UIUtil.SelectComboValue<Enum>(formSettings.cbLanguage, settings.LanguageSelected);
			formSettings.chkLangDebug.Checked = settings.LanguageDebug;
			formSettings.chkLangToken.Checked = settings.LanguageToken;

			// license options
			formSettings.rbLicBasic.Enabled = AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.basic);
			formSettings.rbLicStandard.Enabled = AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.standard);
			formSettings.rbLicAdvanced.Enabled = AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.advanced);
			// Advanced is hidden when its token is unavailable. Basic and standard stay visible
			// but disabled in that case.
			formSettings.rbLicAdvanced.Visible = formSettings.rbLicAdvanced.Enabled;

			// Passing false keeps _lockEvent raised, so showing the saved license does not
			// activate anything.
			formSettings.SelectActiveLicense(settings.ActiveLicense, false);

			// UOM
			formSettings.tbUOMLength.Text = settings.UOMLength.ToString();
			formSettings.tbUOMAngle.Text = settings.UOMAngle.ToString();

			// General tab
			bool isWebView2Installed = UIUtil.IsWebView2Installed();

			formSettings.chkStartWithPlayer.Checked = settings.StartWithPlayer;
			formSettings.chkLockUserInteraction.Checked = settings.LockUserInteraction;
			formSettings.chkDarkThemeOverride.Checked = settings.DarkThemeOverride;

			// By the time this returns with OK, ButtonOK_Click has already updated
			// settings.ActiveLicense on success, so WriteToRegistry below stores it.
			DialogResult result = formSettings.ShowDialog(owner);
			if (result == DialogResult.OK)
			{
				// Language
				settings.LanguageOverride = formSettings.rbLangOverride.Checked;
				settings.LanguageSelected = (AppSettings.E_AppLanguage)UIUtil.GetComboSelectedEnum(formSettings.cbLanguage);
				settings.LanguageDebug = formSettings.chkLangDebug.Checked;
				settings.LanguageToken = formSettings.chkLangToken.Checked;

				settings.StartWithPlayer = formSettings.chkStartWithPlayer.Checked;
				settings.LockUserInteraction = formSettings.chkLockUserInteraction.Checked;
				settings.DarkThemeOverride = formSettings.chkDarkThemeOverride.Checked;

				// If there is no UI to toggle, toggle value needs to be disabled
				if (!darkOveridden) settings.DarkThemeOverride = false;
				if (!isDebug) settings.LanguageOverride = false;

				settings.WriteToRegistry();
			}

			formSettings.Dispose();
			formSettings = null;

			return result;
		}

		private void Translate()
		{
			// LNG takes a key and a fallback text. Here the fallback holds a placeholder that is
			// filled with the product name.
			Text = string.Format(LanguageManager.LNG("formSettings_text", "{0} Settings"), "Design Configurator");

			btnOK.Text = CommonStrings.OK;
			btnCANCEL.Text = CommonStrings.Cancel;

			gbLanguage.Text = LanguageManager.LNG("formSettings_gbLanguage", "Language");
			gbLicense.Text = LanguageManager.LNG("formSettings_gbLicense", "Licensing");
			gbUom.Text = LanguageManager.LNG("formSettings_gbUom", "Selected UOM");
			gbGeneral.Text = LanguageManager.LNG("formSettings_gbGeneral", "General Options");

			rbLangAutomatic.Text = LanguageManager.LNG("formSettings_rbLangAutomatic", "Automatically select from Solid Edge");
			rbLangOverride.Text = LanguageManager.LNG("formSettings_rbLangOverride", "Use specific:");

			lblLength.Text = LanguageManager.LNG("formSettings_lblLength", "Length:");
			lblAngle.Text = LanguageManager.LNG("formSettings_lblAngle", "Angle:");

			chkStartWithPlayer.Text = LanguageManager.LNG("formSettings_chkStartWithPlayer", "Start with play configure page if rules are defined");
			// The tooltip repeats the full translated text of the checkbox.
			toolTip1.SetToolTip(chkStartWithPlayer, chkStartWithPlayer.Text);

			chkLockUserInteraction.Text = LanguageManager.LNG("formSettings_chkLockUserInteraction", "Lock user interaction while configuration is running");
			toolTip1.SetToolTip(chkLockUserInteraction, chkLockUserInteraction.Text);


			// Tab: Licenses
			toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
			rbLicBasic.Text = CommonStrings.License_Basic;
			rbLicStandard.Text = CommonStrings.License_Standard;
			rbLicAdvanced.Text = CommonStrings.License_Advanced;

		}


		/// <summary>
		/// Checks the radio button for basic, standard or advanced. Any other type leaves the
		/// buttons unchanged. The finally block always clears _lockEvent, even when a caller had
		/// raised it before.
		/// </summary>
		public void SelectActiveLicense(AILicenseManager.ELicenseType licType, bool triggerEvents)
		{
			try
			{
				if (!triggerEvents) _lockEvent = true;
				switch (licType)
				{
					case AILicenseManager.ELicenseType.basic:
						rbLicBasic.Checked = true;
						break;
					case AILicenseManager.ELicenseType.standard:
						rbLicStandard.Checked = true;
						break;
					case AILicenseManager.ELicenseType.advanced:
						rbLicAdvanced.Checked = true;
						break;
				}
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(this, ex);
			}
			finally
			{
				_lockEvent = false;
			}
		}

		/// <summary>
		/// Reads the license from the checked radio button and activates it only if it differs from
		/// settings.ActiveLicense. If activation fails, it shows the error when the code is
		/// nonzero, reactivates the original license and checks its button again with events
		/// locked, leaving settings.ActiveLicense unchanged. For example, saved standard with
		/// advanced picked and failing ends with standard active and selected.
		/// </summary>
		private void SetActiveLicense()
		{
			try
			{
				if (_lockEvent) return;

				AILicenseManager.ELicenseType licType = AILicenseManager.ELicenseType.unlicensed;
				AILicenseManager.ELicenseType licTypeOrig = settings.ActiveLicense;

				if (rbLicBasic.Checked)
				{
					licType = AILicenseManager.ELicenseType.basic;
				}
				else if (rbLicStandard.Checked)
				{
					licType = AILicenseManager.ELicenseType.standard;
				}
				else if (rbLicAdvanced.Checked)
				{
					licType = AILicenseManager.ELicenseType.advanced;
				}
				// do nothingif license type was not set...
				if (licType == AILicenseManager.ELicenseType.unlicensed || licType == licTypeOrig) return;

				int errorCode;

				bool licOk = AILicenseManager.SetActiveLicense(licType, out errorCode);
				if (!licOk)
				{
					if (errorCode != 0)
						UIUtil.ShowLicenseError(this, errorCode);

					// Restore original license 
					AILicenseManager.SetActiveLicense(settings.ActiveLicense, out errorCode);
					SelectActiveLicense(licTypeOrig, false);
					return;
				}
				else
				{
					// Keep selected option
					settings.ActiveLicense = licType;
				}
			}
			catch (Exception ex)
			{
				UIUtil.ShowExceptionDialog(this, ex);
			}
		}


		private void ButtonOK_Click(object sender, EventArgs e)
		{
			// The license is applied before the dialog closes. The dialog still closes with OK
			// when activation failed, so the other settings are saved anyway.
			SetActiveLicense();
			DialogResult = DialogResult.OK;
			Close();
		}

		private void ButtonCANCEL_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		private void FormSettings_HelpButtonClicked(object sender, CancelEventArgs e)
		{
			// The title bar help button and btnHelp open the same help file, at different topic
			// ids.
			HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2021");
		}

		private void BtnHelp_Click(object sender, EventArgs e)
		{
			HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "1021");
		}
	}
}
