// The dialog of CallSubConfigAction's parameter button and its "CallFields" parameter. Lists
// the inputs of the called
// sub-assembly's configuration with the expression that gives each one its value.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using AddInStorage;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Models;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>Edits the input expressions a sub-configuration is called with.</summary>
    public class FormCallSubConfig : Form
    {
        internal readonly DataGridView gridFields = new DataGridView();
        internal readonly Label lblSubConfig = new Label();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();
        private MyEdgeBarControl _main;
        private ModelInfo _model;
        internal List<FieldType> Fields = new List<FieldType>();

        public FormCallSubConfig()
        {
            MinimizeBox = false;
            ShowInTaskbar = false;
            Text = "Sub Configure";
            lblSubConfig.Dock = DockStyle.Top;
            lblSubConfig.AutoSize = false;
            lblSubConfig.Height = 22;
            gridFields.Dock = DockStyle.Fill;
            gridFields.AllowUserToAddRows = false;
            gridFields.AllowUserToDeleteRows = false;
            gridFields.RowHeadersVisible = false;
            gridFields.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            // The column names set here are the keys the handlers look up ("colEdit",
            // "colExpression", "colName"), so renaming a column means changing those lookups too;
            // only colExpression is left editable.
            gridFields.Columns.Add(new DataGridViewTextBoxColumn { Name = "colName", HeaderText = CommonStrings.Name, ReadOnly = true });
            gridFields.Columns.Add(new DataGridViewTextBoxColumn { Name = "colType", HeaderText = "Type", ReadOnly = true });
            gridFields.Columns.Add(new DataGridViewTextBoxColumn { Name = "colLabel", HeaderText = "Label", ReadOnly = true });
            gridFields.Columns.Add(new DataGridViewTextBoxColumn { Name = "colExpression", HeaderText = CommonStrings.Expression });
            // The f(x) button column keeps a fixed 40-pixel width while the other columns share
            // the remaining width.
            gridFields.Columns.Add(new DataGridViewButtonColumn { Name = "colEdit", HeaderText = "", Text = "f(x)", UseColumnTextForButtonValue = true, Width = 40, AutoSizeMode = DataGridViewAutoSizeColumnMode.None });
            gridFields.CellContentClick += GridFields_CellContentClick;
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            btnCancel.Text = CommonStrings.Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOk.Text = CommonStrings.OK;
            btnOk.DialogResult = DialogResult.OK;
            bottom.Controls.Add(btnCancel);
            bottom.Controls.Add(btnOk);
            // The Fill-docked grid is added first, so the top label and the bottom button panel
            // added after it claim their edges and the grid takes the space left between them.
            Controls.Add(gridFields);
            Controls.Add(lblSubConfig);
            Controls.Add(bottom);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        /// <summary>The expression button of a row opens the expression editor on that row's expression.</summary>
        private void GridFields_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Ignores header clicks (RowIndex -1), clicks outside the button column, and any click
            // before EditCallSubConfigParameters has set _main.
            if (e.RowIndex < 0 || gridFields.Columns[e.ColumnIndex].Name != "colEdit" || _main == null)
                return;
            // Commits a value still being typed in the cell, so the expression editor opens on
            // what the user sees rather than on the last committed value.
            gridFields.EndEdit();
            var cell = gridFields.Rows[e.RowIndex].Cells["colExpression"];
            // A throwaway TextBox carries the text into EditExpression; its text is copied back to
            // the cell only when that call returns true, so a cancelled edit leaves the cell as it
            // was.
            var tb = new TextBox { Text = Convert.ToString(cell.Value) };
            if (_main.EditExpression(tb, _model, null, null))
                cell.Value = tb.Text;
        }

        /// <summary>
        /// The file of the called sub-assembly: the model's own for "SELF", the sub-assembly of that
        /// name under the model otherwise; null when it is chosen by an expression or not found.
        /// </summary>
        private static string SubConfigFile(MyEdgeBarControl main, ModelInfo model, ModelAction action)
        {
            // Empty or "BY_EXP" gives null because the sub-assembly is then not fixed ahead of
            // time; "SELF" resolves the model's own file.
            string entity = action.RefEntity;
            if (string.IsNullOrEmpty(entity) || entity == "BY_EXP")
                return null;
            if (entity == "SELF")
                return main.ResolveFile(model.File);
            // Any other name is looked up among the sub-assemblies of the model's Solid Edge
            // document that carry Const.Prop_SEDC, matched case-insensitively; the first match
            // wins, and a null list or no match gives null.
            SolidEdgeDocument seDoc = SolidEdgeUtil.GetDocumentFromBase64Key(main.KeyContext, model.Refkey, "");
            List<OccurrenceInfo> subModels = SolidEdgeUtil.GetSubAssemblies(seDoc as AssemblyDocument, Const.Prop_SEDC);
            return subModels?.FirstOrDefault(sm => string.Equals(sm.Name, entity, StringComparison.OrdinalIgnoreCase))?.FileName;
        }

        /// <summary>
        /// The fields to show: the inputs of the sub-assembly's configuration (when its file can be
        /// read) with the expressions already saved for them; without the file, the saved fields.
        /// </summary>
        internal static List<FieldType> MergeFields(List<FieldType> subInputs, List<FieldType> saved)
        {
            // A missing saved list counts as empty.
            saved = saved ?? new List<FieldType>();
            // Without sub-configuration inputs, the saved fields come back unchanged, so their
            // expressions survive when the sub file cannot be found or read.
            if (subInputs == null || subInputs.Count == 0)
                return saved;
            foreach (FieldType f in subInputs)
            {
                // Pairs fields by name, ignoring case: a saved "Width" with "W*2" gives input
                // "WIDTH" the expression "W*2", and an input with no saved match gets "". Saved
                // fields that are no longer inputs are left out of the result, and the input
                // objects themselves are changed.
                FieldType old = saved.FirstOrDefault(s => string.Equals(s.Name, f.Name, StringComparison.OrdinalIgnoreCase));
                f.Expression = old?.Expression ?? "";
            }
            return subInputs;
        }

        private void FillGrid()
        {
            gridFields.Rows.Clear();
            // Rows are ordered by Position; Fields itself keeps its order.
            foreach (FieldType f in Fields.OrderBy(f => f.Position))
            {
                int idx = gridFields.Rows.Add(f.Name, f.DataType.ToString(), f.Label, f.Expression);
                // The row Tag keeps the FieldType, and ReadGrid writes edits back to that same
                // object.
                gridFields.Rows[idx].Tag = f;
                // Required inputs show their name in bold.
                if (f.Required)
                    gridFields.Rows[idx].Cells["colName"].Style.Font = new Font(gridFields.Font, FontStyle.Bold);
            }
        }

        private void ReadGrid()
        {
            // Commits a cell still in edit mode; without this the last typed expression would be
            // lost.
            gridFields.EndEdit();
            foreach (DataGridViewRow row in gridFields.Rows)
            {
                if (row.Tag is FieldType f)
                    f.Expression = Convert.ToString(row.Cells["colExpression"].Value) ?? "";
            }
        }

        /// <summary>Edits the "CallFields" parameter of a sub-configuration call; OK writes it back to the action.</summary>
        public static DialogResult EditCallSubConfigParameters(Control control, UserSettings settings, MyEdgeBarControl main, ModelInfo model, ModelAction action, CallSubConfigAction ruleAction)
        {
            // Starts from the expressions already stored in the action's CallFields parameter.
            List<FieldType> saved = DataModelExt.DeserializeStructureFields(ruleAction.GetParamValue(action, CallSubConfigAction.Param_CallFields));
            List<FieldType> subInputs = null;
            string file = null;
            try
            {
                // An exception while locating or reading the sub-configuration is shown to the
                // user, and the dialog still opens, with subInputs left null so that only the
                // saved fields are listed.
                file = SubConfigFile(main, model, action);
                if (!string.IsNullOrEmpty(file) && File.Exists(file))
                    subInputs = StorageManager<DataModel>.GetDataModelFromStorage("DesignConfig", file)?.InputFieldTypes();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(main.Window, ex);
            }

            using (var frm = new FormCallSubConfig())
            {
                frm._main = main;
                frm._model = model;
                // For example, a reference "Door" whose file resolved shows as "Door  (Door.asm)";
                // with no file the label is just the reference text.
                frm.lblSubConfig.Text = (action.RefEntity ?? "") + (file != null ? "  (" + Path.GetFileName(file) + ")" : "");
                frm.Fields = MergeFields(subInputs, saved);
                frm.FillGrid();
                if (settings != null)
                    UIUtil.RestoreSizeAndLocation(frm, settings.FormCallSubConfig_Location, settings.FormCallSubConfig_Size, settings.FormCallSubConfig_Max);
                DialogResult res = frm.ShowDialog(main.Window);
                // Window size and position are saved only when the dialog is confirmed.
                if (settings != null && res == DialogResult.OK)
                    UIUtil.SaveSizeAndLocation(frm, ref settings.FormCallSubConfig_Location, ref settings.FormCallSubConfig_Size, ref settings.FormCallSubConfig_Max);
                if (res == DialogResult.OK)
                {
                    // The merged list is serialized as a whole, so on OK any saved field that is
                    // no longer an input of the sub-configuration disappears from the parameter.
                    frm.ReadGrid();
                    ruleAction.SetParamValue(action, CallSubConfigAction.Param_CallFields, DataModelExt.SerializeStructureFields(frm.Fields));
                    // The calling control is refreshed with the action's new display text; on
                    // Cancel the parameter is never touched.
                    if (control != null)
                        control.Text = ruleAction.ExpressionAspectGetter(action);
                }
                return res;
            }
        }
    }
}
