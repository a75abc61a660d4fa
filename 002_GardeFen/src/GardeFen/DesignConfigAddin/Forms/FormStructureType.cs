// The dialog of FormCodeLoop's structure-type button.
// Edits the fields of a structure type — name, data type, label, description, required — in a grid;
// OK hands the edited list back in the order of the rows.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Models;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>Edits the fields of a structure type.</summary>
    public class FormStructureType : Form
    {
        internal readonly DataGridView grid = new DataGridView();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();

        public FormStructureType()
        {
            Text = "Structure";
            MinimizeBox = false;
            ShowInTaskbar = false;
            Width = 640;
            Height = 360;
            grid.Dock = DockStyle.Fill;
            // AllowUserToAddRows adds a trailing placeholder row for new entries, and ReadFields
            // skips it through IsNewRow.
            grid.AllowUserToAddRows = true;
            grid.AllowUserToDeleteRows = true;
            // The column Name values ("Name", "DataType", "Label", "Description", "Required") are
            // the keys ReadFields uses to read cells back. The cell order given to Rows.Add in
            // LoadFields must follow the order in which the columns are added here.
            grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Name", HeaderText = "Name" });
            var typeColumn = new DataGridViewComboBoxColumn { Name = "DataType", HeaderText = "Type" };
            // The combo holds the type names as strings. LoadFields writes DataType.ToString()
            // into this cell, and ReadFields parses the chosen name back with Enum.TryParse.
            foreach (var t in new[] { InputField.EFieldDataType.@string, InputField.EFieldDataType.@double, InputField.EFieldDataType.integer, InputField.EFieldDataType.boolean })
                typeColumn.Items.Add(t.ToString());
            grid.Columns.Add(typeColumn);
            grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Label", HeaderText = "Label" });
            // Only the Description column stretches to fill the remaining width.
            grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Description", HeaderText = "Description", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
            grid.Columns.Add(new DataGridViewCheckBoxColumn { Name = "Required", HeaderText = "Required" });
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            btnCancel.Text = CommonStrings.Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOk.Text = CommonStrings.OK;
            btnOk.DialogResult = DialogResult.OK;
            bottom.Controls.Add(btnCancel);
            bottom.Controls.Add(btnOk);
            Controls.Add(grid);
            Controls.Add(bottom);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        /// <summary>Puts the fields into the grid, one row each in their order.</summary>
        internal void LoadFields(List<FieldType> fields)
        {
            // Clearing first makes a reload replace the rows instead of appending to them.
            grid.Rows.Clear();
            // A null list loads as an empty grid. Rows follow Position rather than list order, so
            // fields with positions 2, 0, 1 show as rows 0, 1, 2.
            foreach (var f in (fields ?? new List<FieldType>()).OrderBy(f => f.Position))
                grid.Rows.Add(f.Name, f.DataType.ToString(), f.Label, f.Description, f.Required);
        }

        /// <summary>The fields of the grid's rows that have a name; a field already there keeps its expression.</summary>
        internal List<FieldType> ReadFields(List<FieldType> previous)
        {
            var result = new List<FieldType>();
            foreach (DataGridViewRow row in grid.Rows)
            {
                // Convert.ToString turns an empty cell into an empty string, so a row whose name
                // is missing or only spaces is dropped.
                if (row.IsNewRow) continue;
                string name = Convert.ToString(row.Cells["Name"].Value)?.Trim();
                if (string.IsNullOrEmpty(name)) continue;
                InputField.EFieldDataType type;
                // An empty or unknown type name falls back to string.
                if (!Enum.TryParse(Convert.ToString(row.Cells["DataType"].Value), out type)) type = InputField.EFieldDataType.@string;
                // The earlier field is matched by name without regard to case. Renaming "Width" to
                // "WIDTH" keeps its expression, while renaming it to "Depth" loses it. Among
                // earlier fields that share a name, the first one wins.
                var old = previous?.FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
                result.Add(new FieldType
                {
                    Name = name,
                    DataType = type,
                    Label = Convert.ToString(row.Cells["Label"].Value),
                    Description = Convert.ToString(row.Cells["Description"].Value),
                    Required = row.Cells["Required"].Value is bool b && b,
                    Expression = old?.Expression,
                    Position = result.Count,
                });
            }
            return result;
        }

        /// <summary>Shows the editor; on OK the fields are replaced by the edited list.</summary>
        public static DialogResult ShowStructureType(IWin32Window owner, string title, MyEdgeBarControl main, ref List<FieldType> fields)
        {
            using (var form = new FormStructureType())
            {
                if (!string.IsNullOrEmpty(title)) form.Text = title;
                form.LoadFields(fields);
                var result = form.ShowDialog(owner);
                // Fields is replaced only on OK, so Cancel leaves the caller's reference as it
                // was. The old list is passed in so that expressions carry over to the new one.
                if (result == DialogResult.OK) fields = form.ReadFields(fields);
                return result;
            }
        }
    }
}
