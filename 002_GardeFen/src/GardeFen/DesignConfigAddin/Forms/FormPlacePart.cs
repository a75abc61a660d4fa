/*
 * A modal dialog that edits the placement settings of one place-part action. Initialize copies the
 * action's mode, parameters and tags into the controls, and the radio buttons and reference combo
 * re-run UpdateUI to enable only the fields for the chosen mode. The formula buttons open the
 * shared expression editor, and the CSys buttons list coordinate systems from the assembly, a
 * sub-model or a resolved part file. Only BtnOk_Click writes back, through SaveParameters;
 * cancelling leaves the action as it was. Callers go through EditPlacePartParameters, which also
 * restores and saves the window size.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using static GardeFen.DesignConfigAddin.Actions.PlacePartAction;

namespace GardeFen.DesignConfigAddin.Forms {
    public partial class FormPlacePart : Form {
        /// <summary>
        /// Host control, giving the key context, assembly path, application, settings and the
        /// expression editor. Set by Initialize, which must run before any handler that uses it.
        /// </summary>
        private MyEdgeBarControl _main;
        private ModelInfo _model;
        private ModelAction _action;
        /// <summary>
        /// Helper that reads and writes the action's named parameters and mode; this form never
        /// keeps parameter values itself.
        /// </summary>
        private PlacePartAction _placepart;
        /// <summary>
        /// Starts as the action's stored mode, is overwritten by UpdateUI from the radio buttons,
        /// and is written back by SaveParameters.
        /// </summary>
        private PlacePartAction.EPlacePartMode _mode;

        /// <summary>
        /// Wires every formula text box to the one shared handler and the two CSys picker buttons
        /// to their own handlers, then applies theme and high-DPI font fixes.
        /// </summary>
        public FormPlacePart() {
            InitializeComponent();
            tbfxOrigX.ButtonClick += Expression_ButtonClick;
            tbfxOrigY.ButtonClick += Expression_ButtonClick;
            tbfxOrigZ.ButtonClick += Expression_ButtonClick;
            tbfxAngX.ButtonClick += Expression_ButtonClick;
            tbfxAngY.ButtonClick += Expression_ButtonClick;
            tbfxAngZ.ButtonClick += Expression_ButtonClick;
            tbfxMatrix.ButtonClick += Expression_ButtonClick;
            optMatrix.CheckedChanged +=OptMatrix_CheckedChanged;
            optAbsolute.CheckedChanged +=OptAbsolute_CheckedChanged;
            txtRefModel.ButtonClick +=Expression_ButtonClick;
            txtModelNameExp.ButtonClick +=Expression_ButtonClick;
            cbOrigPartRef.SelectedIndexChanged +=CbOrigPartRef_SelectedIndexChanged;
            txtOrigPartExp.ButtonClick +=Expression_ButtonClick;
            txtOrigCSys.ButtonClick +=Expression_ButtonClick;
            btOrigCSys.Click +=TxtOrigCSys_ButtonClick;
            txtModelCSys.ButtonClick +=Expression_ButtonClick;
            btModelCSys.Click +=TxtModelPartCSys_ButtonClick;
            
            UIUtil.ThemeControlFix(this);
            if (GraphicUtil.IsHighDPI(this)) {
                UIUtil.ChangeFontSize(this, 1f);
            }
        }

        /// <summary>
        /// Each LNG call takes a key and the text to use when no translation is found.
        /// </summary>
        private void Translate() {
            // Translated here so the expression editor opened by Expression_ButtonClick gets the
            // localised prompt.
            lng_compiler_selected_model = GardeFen.Managers.LanguageManager.LNG("compiler_selected_model", lng_compiler_selected_model);
            this.Text = LanguageManager.LNG("formPlacePart_text", "Place Part Parameters");
            lblActionName.Text = LanguageManager.LNG("formPlacePart_lblActionName", "Base Assembly");
            lblAppliedTo.Text = LanguageManager.LNG("formPlacePart_lblAppliedTo", "Placement Part");
            lblTargetName.Text = LanguageManager.LNG("formPlacePart_lblTargetName", "Unique Name");
            
            //Position tab
            tabPagePosition.Text	 = LanguageManager.LNG("formPlacePart_tabPagePosition", "Positioning Mode");
            optMatrix.Text          = LanguageManager.LNG("formPlacePart_optMatrix", "Transform Matrix");
            lblMatrix.Text          = LanguageManager.LNG("formPlacePart_lblMatrix", "MX (4x4)");
            optAbsolute.Text        = LanguageManager.LNG("formPlacePart_optAbsolute", "Relative Position");
            lblOrigX.Text           = LanguageManager.LNG("formPlacePart_lblOrigX", "X");
            lblOrigY.Text           = LanguageManager.LNG("formPlacePart_lblOrigY", "Y");
            lblOrigZ.Text           = LanguageManager.LNG("formPlacePart_lblOrigZ", "Z");
            lblAngX.Text            = LanguageManager.LNG("formPlacePart_lblAngX", "AngX");
            lblAngY.Text            = LanguageManager.LNG("formPlacePart_lblAngY", "AngY");
            lblAngZ.Text            = LanguageManager.LNG("formPlacePart_lblAngZ", "AngZ");

            //Mate Coords
            tabPageMate.Text = LanguageManager.LNG("formPlacePart_tabPageMate", "Mate CSys");
            lblPlacementPart.Text = LanguageManager.LNG("formPlacePart_lblPlacementPart", "Placement part CSys");
            lblTargetPartCSys.Text = LanguageManager.LNG("formPlacePart_lblTargetPartCSys", "CSys");
            lblTargetPart.Text = LanguageManager.LNG("formPlacePart_lblTargetPart", "Target part position");
            lblOrigPartName.Text = LanguageManager.LNG("formPlacePart_lblOrigPartName", "Name");
            lblOrigPartCsys.Text = LanguageManager.LNG("formPlacePart_lblOrigPartCsys", "CSys");

            //Options
            tabPageOptions.Text = LanguageManager.LNG("formPlacePart_tabPageOptions", "Advanced Options");
            chkCSysMate.Text = LanguageManager.LNG("tag_placepart_csysmate", "Apply coordinate system constrain");
            chkReposition.Text = LanguageManager.LNG("tag_placepart_reposition", "Model must already exist and need only to be repositioned");
            chkRollback.Text = LanguageManager.LNG("tag_placepart_rollbackonfail", "Rollback added part on mate errors");
            chkAdjustable.Text = LanguageManager.LNG("tag_placepart_adjustable", "Add part as adjustable");
            
            //Common
            btnOk.Text = CommonStrings.OK;
            btnCancel.Text = CommonStrings.Cancel;
        }

        /// <summary>
        /// Default prompt passed to the expression editor; Translate replaces it.
        /// </summary>
        string lng_compiler_selected_model = "Selected model for rule action";

        /// <summary>
        /// Order matters: mode and translations first, then the combo is filled before
        /// LoadParameters selects the stored reference in it, and UpdateUI last enables controls
        /// for the final state.
        /// </summary>
        public void Initialize(MyEdgeBarControl main, ModelInfo model, ModelAction action,PlacePartAction placepart) {
            _main = main;
            _model = model;
            _action = action;
            _placepart = placepart;
            _mode = _placepart.GetPlacePartMode(_action);

            Translate();
            UIUtil.MakeToolTipOwnerDraw(toolTip1);

            // With BY_EXP the placement part is given as an expression, so its formula button is
            // on and the CSys picker is off, since no single file is known to read CSys names
            // from.
            if (_action.RefEntity=="BY_EXP") {                
                txtRefModel.Enabled = true;
                txtRefModel.ButtonEnabled = true;
                txtModelCSys.ButtonEnabled = true;
                btModelCSys.Enabled = false;
            } else {
                // Otherwise the part is a fixed name, shown as-is with its formula button off, and
                // the CSys picker can open that file.
                txtRefModel.Enabled = true;                
                txtRefModel.ButtonEnabled = false;
                txtRefModel.Text = _action.RefEntity;
                txtModelCSys.ButtonEnabled = true;
                btModelCSys.Enabled =true;
            }
            txtAsmName.Text = _model.Name;            
            // For BY_EXP this text is replaced by the stored model expression in LoadParameters.
            txtRefModel.Text = _action.RefEntity;
            // Setting Checked raises CheckedChanged and so runs UpdateUI before the combo is
            // filled; the Items.Count guard in OptMatrix_CheckedChanged covers that case.
            optAbsolute.Checked= _mode == PlacePartAction.EPlacePartMode.Position;
            optMatrix.Checked= !optAbsolute.Checked;

            FillComboWithSubModels(cbOrigPartRef, model);
            // Index 0 is BASE_ASM when the fill succeeded or fell back to its keyword list.
            cbOrigPartRef.SelectedIndex = 0;
            LoadParameters();
            UpdateUI();
        }

        /// <summary>
        /// The chosen reference decides whether the name expression box is enabled.
        /// </summary>
        private void CbOrigPartRef_SelectedIndexChanged(object sender, EventArgs e) {
            UpdateUI();
        }

        //Pegar CSys do Arquivo Base/Configuração
        private void TxtOrigCSys_ButtonClick(object sender, EventArgs e) {
            List<string> items = new List<string>();
            var mname = cbOrigPartRef.Text;
            switch (mname) {
                case "BY_EXP":
                case "LAST_PLACED":
                return;
            case "BASE_ASM":
                case "":
                    items = SolidEdgeUtil.GetCSysList(_main.KeyContext, _model.Refkey);
                    break;
                default:
                    items = SolidEdgeUtil.GetCSysList(_main.KeyContext, _model.Refkey, mname);
                    break;
            }
            
            var frmTitle = "CSYS " + CommonStrings.From + " " + mname;
            var currval = txtOrigCSys.Text.RemoveQuote();
            List<string> returnvals = new List<string>();
            var result = FormValueSelector.ShowValueSelector(this, _main.Settings.UserSettings, frmTitle, "CSYS", items, currval, ref returnvals);
            // Only the first returned value is used; cancelling or returning nothing keeps the
            // text unchanged.
            if (result == DialogResult.OK && returnvals.Any()) {
                txtOrigCSys.Text =returnvals.FirstOrDefault();
            }

        }

        /// <summary>
        /// Lists CSys names from the placement part's file, found from the part name relative to
        /// the assembly path and model folder; if the file cannot be resolved it returns without a
        /// message.
        /// </summary>
        private void TxtModelPartCSys_ButtonClick(object sender, EventArgs e) {
            if (_action.RefEntity == "BY_EXP") return;
            var modelName = txtRefModel.Text;            
            if (!PathUtil.FileResolve(_main.AsmPath, DataModelExt.ModelFolder(_model), modelName, out string refModelPath)) return;
           
            var items = SolidEdgeUtil.GetCSysByFile(_main.SEApp, refModelPath);
            var frmTitle = "CSYS from " + modelName;
            var currval = txtModelCSys.Text.RemoveQuote();
            List<string> returnvals = new List<string>();
            var result = FormValueSelector.ShowValueSelector(this, _main.Settings.UserSettings, frmTitle, "CSYS", items, currval, ref returnvals);
            if (result == DialogResult.OK && returnvals.Any()) {
                txtModelCSys.Text = returnvals.FirstOrDefault();               
            }
        }      


        /// <summary>
        /// Sub-models come from the occurrence when the model is an internal component, otherwise
        /// from the document found by its key.
        /// </summary>
        private void FillComboWithSubModels(ComboBox combo, ModelInfo model) {
            try {
                combo.Items.Clear();
                if (combo == null || model == null) return;
                List<string> items;
                if (!DataModelExt.IsInternalComponent(model)) {
                    SolidEdge.Framework.Interop.SolidEdgeDocument partDoc = SolidEdgeUtil.GetDocumentFromBase64Key(_main.KeyContext, model.Refkey, "");
                    items = SolidEdgeUtil.GetSubModels(partDoc);
                } else {
                    SolidEdge.Assembly.Interop.Occurrence occurrence = SolidEdgeUtil.GetOccurrenceFromBase64Key(_main.KeyContext, model.Refkey);
                    items = SolidEdgeUtil.GetSubModels(occurrence);
                }
                if (items != null) {
                    UIUtil.FillComboWithStrings(combo, items);
                }
                // Each keyword goes in at index 0, so they end up in reverse order: BASE_ASM,
                // BY_EXP, LAST_SELECTED, LAST_PLACED, then the sub-model names.
                combo.Items.Insert(0, "LAST_PLACED");
                combo.Items.Insert(0, "LAST_SELECTED");
                combo.Items.Insert(0, "BY_EXP");
                combo.Items.Insert(0, "BASE_ASM");
            } catch (Exception ex) {
                // On any failure the combo still gets the four keywords, in the same order, before
                // the error is shown.
                if (combo != null) {
                    combo.Items.Clear();
                    combo.Items.AddRange(new object[] { "BASE_ASM", "BY_EXP", "LAST_SELECTED", "LAST_PLACED" });
                }
                UIUtil.ShowExceptionDialog(_main,ex);
            }
        }

        /// <summary>
        /// Entry point for callers. Size and location are saved only when the dialog closes with
        /// OK; the form is disposed before the result is returned.
        /// </summary>
        public static DialogResult EditPlacePartParameters(IWin32Window owner, UserSettings settings, MyEdgeBarControl main, ModelInfo model, ModelAction action, PlacePartAction placepart) {
            FormPlacePart f = new FormPlacePart();
            f.Initialize(main, model, action, placepart);


            if (settings != null)
                UIUtil.RestoreSizeAndLocation(f, settings.FormPlacePart_Location, settings.FormPlacePart_Size, settings.FormPlacePart_Max);
            DialogResult result = f.ShowDialog(owner);
            if (settings != null && result == DialogResult.OK)
                UIUtil.SaveSizeAndLocation(f, ref settings.FormPlacePart_Location, ref settings.FormPlacePart_Size, ref settings.FormPlacePart_Max);
            f.Dispose();
            return result;

        }

        /// <summary>
        /// Copies stored values into the controls without changing the action.
        /// </summary>
        private void LoadParameters() { 
            tbfxOrigX.Text = _placepart.GetParamValue(_action,Param_OrigX);
            tbfxOrigY.Text = _placepart.GetParamValue(_action,Param_OrigY);
            tbfxOrigZ.Text = _placepart.GetParamValue(_action,Param_OrigZ);
            tbfxAngX.Text = _placepart.GetParamValue(_action, Param_AngX);
            tbfxAngY.Text = _placepart.GetParamValue(_action, Param_AngY);
            tbfxAngZ.Text = _placepart.GetParamValue(_action, Param_AngZ);
            tbfxMatrix.Text = _action.Expression;
            if (_action.RefEntity == "BY_EXP") {
                txtRefModel.Text = _placepart.GetParamValue(_action, Param_ModelExp);
            }
            txtModelNameExp.Text = _placepart.GetParamValue(_action, Param_ModelNameExp);
            // Selects the stored reference in the combo. Its expression is loaded only when that
            // reference is BY_EXP, so the box stays empty otherwise.
            UIUtil.SelectComboValue(cbOrigPartRef, _placepart.GetParamValue(_action, Param_OrigPartRef));
            var epkey = _placepart.GetParamValue(_action, Param_OrigPartRef);
            if (epkey == "BY_EXP") {                
                txtOrigPartExp.Text = _placepart.GetParamValue(_action, Param_OrigPartExp);
            }
            txtOrigCSys.Text = _placepart.GetParamValue(_action,Param_OrigCSys);
            txtModelCSys.Text = _placepart.GetParamValue(_action, Param_MateCSys);
            // Each checkbox is on when its tag occurs in the action's tag string.
            chkCSysMate.Checked = TagsUtil.IsTagInString(_action.Tag, PlacePartAction.Tag_CSYSMATE);
            chkReposition.Checked = TagsUtil.IsTagInString(_action.Tag, PlacePartAction.Tag_REPOSITION);
            chkRollback.Checked = TagsUtil.IsTagInString(_action.Tag, PlacePartAction.Tag_ROLLBACKONFAIL);
            chkAdjustable.Checked = TagsUtil.IsTagInString(_action.Tag, PlacePartAction.Tag_ADJUSTABLE);
        }

        /// <summary>
        /// The only place the action is changed; called from BtnOk_Click.
        /// </summary>
        private void SaveParameters() {
            _placepart.SetMode(_action,_mode);
            _placepart.SetParamValue(_action,Param_OrigX, tbfxOrigX.Text);
            _placepart.SetParamValue(_action,Param_OrigY, tbfxOrigY.Text);
            _placepart.SetParamValue(_action,Param_OrigZ, tbfxOrigZ.Text);
            _placepart.SetParamValue(_action,Param_AngX, tbfxAngX.Text);
            _placepart.SetParamValue(_action,Param_AngY, tbfxAngY.Text);
            _placepart.SetParamValue(_action,Param_AngZ, tbfxAngZ.Text);
            _action.Expression = tbfxMatrix.Text;
            // The model expression is stored only for BY_EXP; the part-name expression below is
            // stored whatever the reference is.
            if (_action.RefEntity == "BY_EXP") {
                _placepart.SetParamValue(_action, Param_ModelExp, txtRefModel.Text);
            } 
            _placepart.SetParamValue(_action, Param_ModelNameExp, txtModelNameExp.Text);
            _placepart.SetParamValue(_action,Param_OrigCSys, txtOrigCSys.Text );
            _placepart.SetParamValue(_action,Param_OrigPartRef, cbOrigPartRef.Text);
            _placepart.SetParamValue(_action,Param_OrigPartExp, txtOrigPartExp.Text);
            _placepart.SetParamValue(_action,Param_MateCSys, txtModelCSys.Text);
            // Tag is rebuilt from empty, so it holds only the checked ones of these four tags,
            // joined in this order; for example, CSysMate and Rollback checked give Tag_CSYSMATE
            // followed by Tag_ROLLBACKONFAIL.
            _action.Tag = "";
            _action.Tag +=  chkCSysMate.Checked ? PlacePartAction.Tag_CSYSMATE : "";
            _action.Tag +=  chkReposition.Checked ? PlacePartAction.Tag_REPOSITION : "";
            _action.Tag +=  chkRollback.Checked ? PlacePartAction.Tag_ROLLBACKONFAIL : "";
            _action.Tag +=  chkAdjustable.Checked ? PlacePartAction.Tag_ADJUSTABLE : "";
        }

        /// <summary>
        /// Derives _mode from the radio buttons, then enables controls for it. Matrix mode enables
        /// only the matrix field and the radio buttons; Position mode enables the offsets, angles
        /// and the whole Mate tab.
        /// </summary>
        private void UpdateUI() {
            if (optMatrix.Checked) _mode = PlacePartAction.EPlacePartMode.Matrix;
            else _mode = PlacePartAction.EPlacePartMode.Position;
            var pos = _mode == PlacePartAction.EPlacePartMode.Position;
            foreach (Control c in tabPagePosition.Controls) {
                if (c is RadioButton) continue;
                c.Enabled = pos;
            }
            // These two sit on the Position tab, so the loop above has just set them to pos; these
            // lines must follow the loop to invert that.
            tbfxMatrix.Enabled = !pos;
            lblMatrix.Enabled = !pos;
            foreach (Control c in tabPageMate.Controls) {
                c.Enabled = pos;
            }
            // Within Position mode the name expression box is only usable when the reference is
            // BY_EXP.
            if (pos) {
                txtOrigPartExp.Enabled = cbOrigPartRef.Text == "BY_EXP";
            }
            // The combo's background is set here to follow its enabled state, grey when disabled.
            if (cbOrigPartRef.Enabled) {
                cbOrigPartRef.BackColor = System.Drawing.SystemColors.Window;
            } else {
                cbOrigPartRef.BackColor = System.Drawing.SystemColors.Control;
            }
        }

        /// <summary>
        /// Shared by every formula box; the clicked control is passed to the editor, which works on
        /// that control.
        /// </summary>
        private void Expression_ButtonClick(object sender, EventArgs e) {
            try {
                var ok = _main.EditExpression((Control)sender, _model, "ModelType", lng_compiler_selected_model, false);
                if (!ok) return;
            } catch (Exception ex) {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

      
        /// <summary>
        /// Opens the add-in's help file at this dialog's topic.
        /// </summary>
        private void FormPlacePart_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e) {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2050");
        }

        /// <summary>
        /// Saves before closing so the action holds the edited values by the time ShowDialog
        /// returns OK.
        /// </summary>
        private void BtnOk_Click(object sender, EventArgs e){
            SaveParameters();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void BtnCancel_Click(object sender, EventArgs e){
            DialogResult = DialogResult.Cancel;
            Close();
        }


        /// <summary>
        /// Switching to matrix mode resets the reference to index 0 (BASE_ASM after a normal fill),
        /// which raises SelectedIndexChanged when the index changes.
        /// </summary>
        private void OptMatrix_CheckedChanged(object sender, EventArgs e) {
            if (optMatrix.Checked) {
                if (cbOrigPartRef.Items.Count > 0) {
                    cbOrigPartRef.SelectedIndex = 0;
                }

            }
            UpdateUI();
        }

        /// <summary>
        /// Toggling fires CheckedChanged on both radio buttons, so UpdateUI runs for each; it reads
        /// optMatrix, so both runs give the same mode.
        /// </summary>
        private void OptAbsolute_CheckedChanged(object sender, EventArgs e) {
            UpdateUI();
        }

    }
}
