// A list of a model's file
// properties with a filter box; OK returns the chosen properties.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Models;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>Picks file properties ("category/name") of a model.</summary>
    public class FormPropertySelector : Form
    {
        internal readonly TextBox tbFilter = new TextBox();
        /// <summary>
        /// Each row's Tag holds its PropertyItem; every row gets a value subitem, but it appears
        /// only when the Value column is added.
        /// </summary>
        internal readonly ListView lvProps = new ListView();
        internal readonly CheckBox cbFlag = new CheckBox();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();
        /// <summary>
        /// The full, unfiltered list; FillList rebuilds the visible rows from it.
        /// </summary>
        private List<PropertyItem> _items = new List<PropertyItem>();

        public FormPropertySelector()
        {
            MinimizeBox = false;
            ShowInTaskbar = false;
            tbFilter.Dock = DockStyle.Top;
            // Every edit of the filter rebuilds the list, which drops the current selection.
            tbFilter.TextChanged += (s, e) => FillList();
            lvProps.Dock = DockStyle.Fill;
            lvProps.View = View.Details;
            lvProps.FullRowSelect = true;
            lvProps.HideSelection = false;
            lvProps.Columns.Add("Category", 100);
            lvProps.Columns.Add(CommonStrings.Name, 150);
            // A double-click closes with OK only when something is selected.
            lvProps.DoubleClick += (s, e) => { if (lvProps.SelectedItems.Count > 0) DialogResult = DialogResult.OK; };
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            btnCancel.Text = CommonStrings.Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOk.Text = CommonStrings.OK;
            btnOk.DialogResult = DialogResult.OK;
            cbFlag.AutoSize = true;
            cbFlag.Visible = false;
            bottom.Controls.Add(btnCancel);
            bottom.Controls.Add(btnOk);
            // With right-to-left flow, Cancel ends up rightmost, then OK, with the optional check
            // box to their left.
            bottom.Controls.Add(cbFlag);
            Controls.Add(lvProps);
            Controls.Add(tbFilter);
            Controls.Add(bottom);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        private void FillList()
        {
            // Matching is a case-insensitive substring test on the "category/name" form, so "wid"
            // keeps "Custom/Width"; an empty or blank filter shows everything.
            string filter = tbFilter.Text.Trim();
            lvProps.BeginUpdate();
            lvProps.Items.Clear();
            foreach (PropertyItem p in _items.Where(i => filter.Length == 0 || i.FullyQualifiedPropName().IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0))
            {
                var lvi = new ListViewItem(new[] { p.Category, p.Name, p.Value }) { Tag = p };
                lvProps.Items.Add(lvi);
            }
            lvProps.EndUpdate();
        }

        /// <summary>
        /// Shows the properties of model <paramref name="diaName"/>; the one named
        /// <paramref name="lstFilterSelectedItemsNames"/> (by name or "category/name") starts selected.
        /// With <paramref name="allowGetValue"/> the current values are shown and several properties
        /// can be taken at once. OK fills <paramref name="selected"/>.
        /// </summary>
        public static DialogResult ShowPropertySelector(IWin32Window owner, UserSettings settings, string diaName, bool allowGetValue,
            IEnumerable<PropertyItem> lstItems, string lstFilterSelectedItemsNames, ref List<PropertyItem> selected)
        {
            // The same dialog without the check box; the check box result is thrown away.
            return ShowPropertySelector(owner, settings, diaName, allowGetValue, lstItems, lstFilterSelectedItemsNames, ref selected, null, false, out bool _);
        }

        /// <summary>As above; a non-empty <paramref name="flagText"/> adds a check box (starting at
        /// <paramref name="flagValue"/>) whose state comes back in <paramref name="flagChecked"/>.</summary>
        public static DialogResult ShowPropertySelector(IWin32Window owner, UserSettings settings, string diaName, bool allowGetValue,
            IEnumerable<PropertyItem> lstItems, string lstFilterSelectedItemsNames, ref List<PropertyItem> selected,
            string flagText, bool flagValue, out bool flagChecked)
        {
            // Preset so that a cancelled dialog returns the caller's value unchanged.
            flagChecked = flagValue;
            using (var frm = new FormPropertySelector())
            {
                frm.Text = diaName;
                // Several properties can be picked only in value mode.
                frm.lvProps.MultiSelect = allowGetValue;
                if (allowGetValue)
                    frm.lvProps.Columns.Add(CommonStrings.Value, 150);
                // The items are copied once; a null sequence gives an empty list.
                frm._items = lstItems?.ToList() ?? new List<PropertyItem>();
                frm.FillList();
                if (!string.IsNullOrEmpty(flagText))
                {
                    frm.cbFlag.Text = flagText;
                    frm.cbFlag.Checked = flagValue;
                    frm.cbFlag.Visible = true;
                }
                // Preselects the first row whose name or full "category/name" equals the given
                // text, ignoring case; the filter is still empty at this point, so every item is
                // searched.
                string cur = lstFilterSelectedItemsNames ?? "";
                foreach (ListViewItem lvi in frm.lvProps.Items)
                {
                    var p = (PropertyItem)lvi.Tag;
                    if (cur.Length > 0 && (string.Equals(p.Name, cur, StringComparison.OrdinalIgnoreCase) || string.Equals(p.FullyQualifiedPropName(), cur, StringComparison.OrdinalIgnoreCase)))
                    {
                        lvi.Selected = true;
                        lvi.EnsureVisible();
                        break;
                    }
                }
                if (settings != null)
                {
                    // The stored size is always applied, but the stored location only when one
                    // exists; otherwise the dialog centers on its owner.
                    frm.Size = settings.FormProp_Size;
                    if (settings.FormProp_Location != Point.Empty)
                    {
                        frm.StartPosition = FormStartPosition.Manual;
                        frm.Location = settings.FormProp_Location;
                    }
                    else
                        frm.StartPosition = FormStartPosition.CenterParent;
                }
                DialogResult dr = frm.ShowDialog(owner);
                // Size and location are remembered even when the dialog is cancelled.
                if (settings != null)
                {
                    settings.FormProp_Size = frm.Size;
                    settings.FormProp_Location = frm.Location;
                }
                if (dr == DialogResult.OK)
                {
                    // The caller's list is reused (cleared and refilled) or created when null; on
                    // Cancel it stays as passed in.
                    if (selected == null)
                        selected = new List<PropertyItem>();
                    selected.Clear();
                    selected.AddRange(frm.lvProps.SelectedItems.Cast<ListViewItem>().Select(i => (PropertyItem)i.Tag));
                    // The check box state is read back only on OK.
                    flagChecked = frm.cbFlag.Checked;
                }
                return dr;
            }
        }
    }
}
