// A list of a model's variables
// and dimensions with a filter box and a driving/driven filter; OK returns the chosen variables.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Models;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>Picks variables of a model.</summary>
    public class FormVariableSelector : Form
    {
        /// <summary>Which variables the list shows: all, only those a value can be given to, or only driven ones.</summary>
        public enum E_VarFilterType { Both, DrivingOnly, DrivenOnly }

        internal readonly TextBox tbFilter = new TextBox();
        internal readonly ComboBox cbFilterType = new ComboBox();
        internal readonly ListView lvVars = new ListView();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();
        /// <summary>
        /// The full variable list. FillList shows only the entries IsShown accepts.
        /// </summary>
        private List<VariableItem> _items = new List<VariableItem>();
        private bool _showSystem;
        /// <summary>
        /// System variables are hidden by default and dimensions are shown, until
        /// ShowVariableSelector sets both flags.
        /// </summary>
        private bool _showDimensions = true;
        private Action<VariableItem, VariableItem> _onSelect;
        /// <summary>
        /// The item last reported to _onSelect. The callback fires only when the selected item
        /// differs from this one.
        /// </summary>
        private VariableItem _lastSelected;

        public FormVariableSelector()
        {
            MinimizeBox = false;
            ShowInTaskbar = false;
            var top = new Panel { Dock = DockStyle.Top, Height = 24 };
            cbFilterType.DropDownStyle = ComboBoxStyle.DropDownList;
            cbFilterType.Dock = DockStyle.Right;
            cbFilterType.Width = 110;
            // The combo items are the enum names in declaration order, so each index equals the
            // enum value: 0 is Both, 1 is DrivingOnly and 2 is DrivenOnly. FilterType relies on
            // this when it casts between the two.
            cbFilterType.Items.AddRange(Enum.GetNames(typeof(E_VarFilterType)));
            cbFilterType.SelectedIndex = 0;
            // Changing the filter type or the text rebuilds the list through FillList.
            cbFilterType.SelectedIndexChanged += (s, e) => FillList();
            tbFilter.Dock = DockStyle.Fill;
            tbFilter.TextChanged += (s, e) => FillList();
            top.Controls.Add(tbFilter);
            top.Controls.Add(cbFilterType);
            lvVars.Dock = DockStyle.Fill;
            lvVars.View = View.Details;
            lvVars.FullRowSelect = true;
            lvVars.HideSelection = false;
            lvVars.MultiSelect = false;
            lvVars.Columns.Add(CommonStrings.Name, 140);
            lvVars.Columns.Add(CommonStrings.Value, 90);
            lvVars.Columns.Add("Formula", 120);
            lvVars.DoubleClick += (s, e) => { if (lvVars.SelectedItems.Count > 0) DialogResult = DialogResult.OK; };
            lvVars.SelectedIndexChanged += (s, e) =>
            {
                // Tag holds the VariableItem that FillList attached to the row. With multi-select,
                // only the first selected row counts here.
                VariableItem cur = lvVars.SelectedItems.Count > 0 ? (VariableItem)lvVars.SelectedItems[0].Tag : null;
                // Items are compared by reference, so reselecting the same object raises no
                // callback. An emptied selection is reported as (previous, null).
                if (cur == _lastSelected)
                    return;
                var prev = _lastSelected;
                _lastSelected = cur;
                _onSelect?.Invoke(prev, cur);
            };
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            btnCancel.Text = CommonStrings.Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOk.Text = CommonStrings.OK;
            btnOk.DialogResult = DialogResult.OK;
            bottom.Controls.Add(btnCancel);
            bottom.Controls.Add(btnOk);
            Controls.Add(lvVars);
            Controls.Add(top);
            Controls.Add(bottom);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        internal E_VarFilterType FilterType
        {
            get { return (E_VarFilterType)cbFilterType.SelectedIndex; }
            // Setting the index raises SelectedIndexChanged, so assigning FilterType also rebuilds
            // the list.
            set { cbFilterType.SelectedIndex = (int)value; }
        }

        /// <summary>A variable the list shows under the current filters.</summary>
        internal bool IsShown(VariableItem v)
        {
            // The tests run in order: system flag, dimension flag, driving/driven, then text. Both
            // ignores IsDriven, DrivingOnly hides driven variables, and DrivenOnly hides the rest.
            if (v.IsSystem && !_showSystem)
                return false;
            if (v.IsDimension && !_showDimensions)
                return false;
            if (FilterType == E_VarFilterType.DrivingOnly && v.IsDriven)
                return false;
            if (FilterType == E_VarFilterType.DrivenOnly && !v.IsDriven)
                return false;
            string filter = tbFilter.Text.Trim();
            // The trimmed text is matched without regard to case against Name or SystemName, with
            // null treated as empty. So "len" shows a variable named "Length" even when its
            // SystemName does not contain it.
            return filter.Length == 0 || (v.Name ?? "").IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0
                || (v.SystemName ?? "").IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0;
        }

        private void FillList()
        {
            lvVars.BeginUpdate();
            lvVars.Items.Clear();
            foreach (VariableItem v in _items.Where(IsShown))
                lvVars.Items.Add(new ListViewItem(new[] { v.IsSystem ? v.SystemName : v.Name, v.Value, v.Formula }) { Tag = v });
            lvVars.EndUpdate();
        }

        /// <summary>
        /// Shows the variables <paramref name="vars"/> of <paramref name="title"/>'s model, filtered by
        /// <paramref name="filter"/> (system variables only with <paramref name="showSystem"/>,
        /// dimensions only with <paramref name="showDimensions"/>); <paramref name="currentName"/>
        /// starts selected. <paramref name="onSelect"/> (previous, current) follows the selection.
        /// OK fills <paramref name="selected"/>.
        /// </summary>
        public static DialogResult ShowVariableSelector(IWin32Window owner, UserSettings settings, string title, bool multiSelect,
            bool showSystem, E_VarFilterType filter, bool showDimensions, List<VariableItem> vars, string currentName,
            Action<VariableItem, VariableItem> onSelect, ref List<VariableItem> selected)
        {
            using (var frm = new FormVariableSelector())
            {
                frm.Text = title;
                // A null list shows an empty selector.
                frm._items = vars ?? new List<VariableItem>();
                frm._showSystem = showSystem;
                frm._showDimensions = showDimensions;
                frm.lvVars.MultiSelect = multiSelect;
                frm.FilterType = filter;
                frm.FillList();
                // Only rows that passed the filters are searched, so a currentName hidden by them
                // is not preselected. The first row whose Name or SystemName equals it, ignoring
                // case, is selected and scrolled into view. An empty or null name selects nothing.
                foreach (ListViewItem lvi in frm.lvVars.Items)
                {
                    var v = (VariableItem)lvi.Tag;
                    if (!string.IsNullOrEmpty(currentName) && (string.Equals(v.Name, currentName, StringComparison.OrdinalIgnoreCase) || string.Equals(v.SystemName, currentName, StringComparison.OrdinalIgnoreCase)))
                    {
                        lvi.Selected = true;
                        lvi.EnsureVisible();
                        break;
                    }
                }
                frm._onSelect = onSelect;
                if (settings != null)
                {
                    frm.Size = settings.FormVar_Size;
                    // A saved location of Point.Empty counts as unplaced, so the dialog is centred
                    // on its owner. Without settings the form keeps its default size and position.
                    if (settings.FormVar_Location != Point.Empty)
                    {
                        frm.StartPosition = FormStartPosition.Manual;
                        frm.Location = settings.FormVar_Location;
                    }
                    else
                        frm.StartPosition = FormStartPosition.CenterParent;
                }
                DialogResult dr = frm.ShowDialog(owner);
                // Size and location are stored whatever the result, Cancel included.
                if (settings != null)
                {
                    settings.FormVar_Size = frm.Size;
                    settings.FormVar_Location = frm.Location;
                }
                if (dr == DialogResult.OK)
                {
                    // The caller's list is cleared and refilled in place on OK and left untouched
                    // on Cancel.
                    if (selected == null)
                        selected = new List<VariableItem>();
                    selected.Clear();
                    // Each selected row yields the VariableItem stored in its Tag. With single
                    // selection this is at most one item.
                    selected.AddRange(frm.lvVars.SelectedItems.Cast<ListViewItem>().Select(i => (VariableItem)i.Tag));
                }
                return dr;
            }
        }
    }
}
