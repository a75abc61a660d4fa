/*
 * Lets the user edit the parameters of one view-config rule action in a modal dialog.
 * EditViewConfigParameters builds the form, calls Initialize, restores the saved window layout and
 * shows the dialog. Initialize keeps references to the edge bar control, model, action and
 * view-config object, and LoadParameters copies their values into the fields. UpdateUI then
 * enables or disables fields based on the checkboxes. On OK, SaveParameters writes every field
 * back through SetParamValue and rebuilds the action's tag string, while Cancel leaves the action
 * untouched. Initialize must run before the dialog is shown, because the button handlers
 * dereference _main, _model and _action.
 */
using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.DesignConfigAddin.Properties;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Forms {
    public partial class FormViewConfig : Form {
        /// <summary>
        /// Null until Initialize runs; ShowView_ButtonClick and Expression_ButtonClick both use it.
        /// </summary>
        private MyEdgeBarControl _main;
        public FormViewConfig() {
            InitializeComponent();

            // All nine expression boxes share one handler, which passes the sender on so the
            // correct box is edited.
            tbfxModelLink.ButtonClick += Expression_ButtonClick;
            tbfxModelConf.ButtonClick += Expression_ButtonClick;
            tbfxOrigX.ButtonClick += Expression_ButtonClick;
            tbfxOrigY.ButtonClick += Expression_ButtonClick;
            tbfxCropLeft.ButtonClick += Expression_ButtonClick;
            tbfxCropRight.ButtonClick += Expression_ButtonClick;
            tbfxCropTop.ButtonClick += Expression_ButtonClick;
            tbfxCropBottom.ButtonClick += Expression_ButtonClick;
            tbfxScale.ButtonClick += Expression_ButtonClick;
            btnShowView.Click += ShowView_ButtonClick;
            // UpdateUI reads only these two checkboxes, so they are the only ones wired to it.
            chkDelView.CheckedChanged += ChkBox_CheckedChanged;
            chkAutoscale.CheckedChanged += ChkBox_CheckedChanged;

            // The theme fix runs first; on high-DPI displays the font size of the whole form is
            // then raised by one step.
            UIUtil.ThemeControlFix(this);
            if (GraphicUtil.IsHighDPI(this)) {
                UIUtil.ChangeFontSize(this, 1);
            }
        }
        // ---------------------------------------------
        // UI stuff
        // ---------------------------------------------
        private void ShowView_ButtonClick(object sender, EventArgs e) {
            try {
                // If the view cannot be highlighted, the warning is shown and the dialog stays
                // open. On success, BtnOk_Click saves all fields and closes the dialog with OK, so
                // locating the view also commits the current edits.
                if (!SolidEdgeActions.DraftViewHighlight(_main.SEApp, _model.File, _action.UserOrRefEntity, out var errorToShow)) {
                    UIUtil.ShowWarningDialog(this, errorToShow);
                    return;
                }
                BtnOk_Click(null, null);
            } catch (Exception ex) {
                UIUtil.ShowExceptionDialog(this, ex);
                return;
            }
        }
        private void ChkBox_CheckedChanged(object sender, EventArgs e) {
            UpdateUI();
        }
        private void Translate() {
            // The current field value is passed as the fallback, so the English default is kept
            // when no translation exists.
            lng_compiler_selected_model = LanguageManager.LNG("compiler_selected_model", lng_compiler_selected_model);

            Text = LanguageManager.LNG("formViewConfig_text", "View Config Parameters");

            lblOrigX.Text = LanguageManager.LNG("formPlacePart_lblOrigX", "X");
            lblOrigY.Text = LanguageManager.LNG("formPlacePart_lblOrigY", "Y");

            btnOk.Text = CommonStrings.OK;
            btnCancel.Text = CommonStrings.Cancel;
        }
        /// <summary>
        /// Translate runs before the fields are filled. LoadParameters runs before UpdateUI, so the
        /// enabled states follow the loaded checkbox values.
        /// </summary>
        public void Initialize(MyEdgeBarControl main, ModelInfo model, ModelAction action, ViewConfigAction viewconfig) {
            _main = main;
            _model = model;
            _action = action;
            _viewconfig = viewconfig;

            Translate();

            txtDftModel.Text = PathUtil.GetFileName(_model.File);
            txtViewName.Text = _action.RefEntityUI();

            LoadParameters();
            UpdateUI();
        }

        private ModelInfo _model;
        private ModelAction _action;

        private ViewConfigAction _viewconfig;

        /// <summary>
        /// When settings is null, restoring and saving the window layout are both skipped. The
        /// layout is saved only when the result is OK. The form is disposed before the result is
        /// returned.
        /// </summary>
        public static DialogResult EditViewConfigParameters(IWin32Window owner, UserSettings settings, MyEdgeBarControl main, ModelInfo model, ModelAction action, ViewConfigAction viewconfig) {
            var formViewConfig = new FormViewConfig();
            formViewConfig.Initialize(main, model, action, viewconfig);

            if (settings != null)
                UIUtil.RestoreSizeAndLocation(formViewConfig, settings.FormViewConfig_Location, settings.FormViewConfig_Size, settings.FormViewConfig_Max);

            var result = formViewConfig.ShowDialog(owner);

            if (settings != null && result == DialogResult.OK)
                UIUtil.SaveSizeAndLocation(formViewConfig, ref settings.FormViewConfig_Location, ref settings.FormViewConfig_Size, ref settings.FormViewConfig_Max);

            formViewConfig.Dispose();
            return result;
        }
        private void LoadParameters() {
            tbfxModelLink.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_ModelLink);
            tbfxModelConf.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_ModelConf);

            tbfxOrigX.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_OrigX);
            tbfxOrigY.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_OrigY);

            tbfxCropLeft.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_CropLeft);
            tbfxCropRight.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_CropRight);
            tbfxCropTop.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_CropTop);
            tbfxCropBottom.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_CropBottom);

            tbfxScale.Text = _viewconfig.GetParamValue(_action, ViewConfigAction.Param_Scale);

            // Setting Checked raises CheckedChanged, so UpdateUI may already run here, before
            // Initialize calls it.
            chkDelView.Checked = TagsUtil.IsTagInString(_action.Tag, ViewConfigAction.Tag_DELETEVIEW);
            chkAutoscale.Checked = TagsUtil.IsTagInString(_action.Tag, ViewConfigAction.Tag_AUTOSCALE);
            chkUncrop.Checked = TagsUtil.IsTagInString(_action.Tag, ViewConfigAction.Tag_UNCROP);
        }
        private void SaveParameters() {
            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_ModelLink, tbfxModelLink.Text);
            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_ModelConf, tbfxModelConf.Text);

            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_OrigX, tbfxOrigX.Text);
            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_OrigY, tbfxOrigY.Text);

            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_CropLeft, tbfxCropLeft.Text);
            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_CropRight, tbfxCropRight.Text);
            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_CropTop, tbfxCropTop.Text);
            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_CropBottom, tbfxCropBottom.Text);

            _viewconfig.SetParamValue(_action, ViewConfigAction.Param_Scale, tbfxScale.Text);

            // The tag is rebuilt from scratch in a fixed order. For example, with Delete View and
            // Uncrop checked it becomes Tag_DELETEVIEW followed by Tag_UNCROP; with nothing
            // checked it is an empty string. Any other tags the action held are dropped.
            _action.Tag = "";
            _action.Tag += chkDelView.Checked ? ViewConfigAction.Tag_DELETEVIEW : "";
            _action.Tag += chkAutoscale.Checked ? ViewConfigAction.Tag_AUTOSCALE : "";
            _action.Tag += chkUncrop.Checked ? ViewConfigAction.Tag_UNCROP : "";
        }
        /// <summary>
        /// Delete View disables the model, origin, left and right crop, and scale fields. Autoscale
        /// disables only scale. Crop top and bottom stay enabled in every case. Disabled boxes keep
        /// their text, and SaveParameters still writes it.
        /// </summary>
        private void UpdateUI() {
            bool dv = chkDelView.Checked ;
            bool dv2 = chkAutoscale.Checked;

            // on/off
            tbfxModelLink.Enabled = !dv;
            tbfxModelConf.Enabled = !dv;

            tbfxOrigX.Enabled = !dv;
            tbfxOrigY.Enabled = !dv;

            tbfxCropLeft.Enabled = !dv;
            tbfxCropRight.Enabled = !dv;

            tbfxScale.Enabled = !(dv2 || dv);

        }
        private string lng_compiler_selected_model = "Selected model for rule action";
        private void Expression_ButtonClick(object sender, EventArgs e) {
            try {
                // The "ModelType" argument and the translated caption are passed to the expression
                // editor for the clicked box. A false result simply returns, and an exception is
                // shown without closing the form.
                bool ok = _main.EditExpression((Control)sender, _model, "ModelType", lng_compiler_selected_model, true);
                if (!ok)
                    return;
            } catch (Exception ex) {
                UIUtil.ShowExceptionDialog(this, ex);
                return;
            }
        }

        // show help
        private void FormPlacePart_HelpButtonClicked(object sender, CancelEventArgs e) {
            // Opens topic "2070" in the help file at the given relative path.
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2070");
        }
        private void BtnOk_Click(object sender, EventArgs e) {
            SaveParameters();
            // Setting DialogResult on a modal form ends ShowDialog with that value, which is what
            // EditViewConfigParameters checks.
            DialogResult = DialogResult.OK;
            this.Close();
        }
        private void BtnCancel_Click(object sender, EventArgs e) {
            // SaveParameters is not called, so edits made in the dialog never reach the action.
            DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
