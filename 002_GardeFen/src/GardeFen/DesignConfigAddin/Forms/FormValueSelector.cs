// A list of values with a filter box; OK returns the chosen values.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Models;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>Picks one or more values out of a list of names.</summary>
    public class FormValueSelector : Form
    {
        internal readonly TextBox tbFilter = new TextBox();
        internal readonly ListBox lbValues = new ListBox();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();
        /// <summary>
        /// The full, unfiltered list. FillList copies only the matching entries into the list box.
        /// </summary>
        private List<string> _items = new List<string>();

        public FormValueSelector()
        {
            Text = "Select";
            MinimizeBox = false;
            ShowInTaskbar = false;
            tbFilter.Dock = DockStyle.Top;
            lbValues.Dock = DockStyle.Fill;
            lbValues.IntegralHeight = false;
            // Setting DialogResult closes the modal dialog with OK, as the OK button does, but
            // only when an item is selected.
            lbValues.DoubleClick += (s, e) => { if (lbValues.SelectedItem != null) { DialogResult = DialogResult.OK; } };
            // Every edit of the filter rebuilds the list. Removing the items also drops the
            // current selection.
            tbFilter.TextChanged += (s, e) => FillList();
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            btnCancel.Text = CommonStrings.Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOk.Text = CommonStrings.OK;
            btnOk.DialogResult = DialogResult.OK;
            bottom.Controls.Add(btnCancel);
            bottom.Controls.Add(btnOk);
            // Docking is laid out from the last-added control backwards. The bottom panel and the
            // filter box claim their edges first, and the list fills what is left.
            Controls.Add(lbValues);
            Controls.Add(tbFilter);
            Controls.Add(bottom);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        private void FillList()
        {
            string filter = tbFilter.Text.Trim();
            // BeginUpdate and EndUpdate stop redrawing while the list is rebuilt.
            lbValues.BeginUpdate();
            lbValues.Items.Clear();
            // A trimmed empty filter shows every item. Otherwise the match is a substring test
            // that ignores case, so "bo" matches both "Bolt" and "Elbow".
            foreach (string item in _items.Where(i => filter.Length == 0 || (i ?? "").IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0))
                lbValues.Items.Add(item);
            lbValues.EndUpdate();
        }

        /// <summary>
        /// Shows the values of <paramref name="items"/> with <paramref name="currval"/> selected; OK
        /// fills <paramref name="returnvals"/> with the selected values.
        /// </summary>
        public static DialogResult ShowValueSelector(IWin32Window owner, UserSettings settings, string title, string valueName,
            List<string> items, string currval, ref List<string> returnvals)
        {
            using (var frm = new FormValueSelector())
            {
                frm.Text = title;
                // With single selection, returnvals receives at most one value, even though it is
                // a list.
                frm.lbValues.SelectionMode = SelectionMode.One;
                frm._items = items ?? new List<string>();
                frm.FillList();
                // FindStringExact ignores case and returns -1 when nothing matches, in which case
                // nothing is preselected. A null currval is searched as an empty string.
                int idx = frm.lbValues.FindStringExact(currval ?? "");
                if (idx >= 0)
                    frm.lbValues.SelectedIndex = idx;
                if (settings != null)
                {
                    frm.Size = settings.FormValue_Size;
                    // A saved location of Point.Empty counts as "never placed", so the dialog is
                    // centred on its owner instead.
                    if (settings.FormValue_Location != Point.Empty)
                    {
                        frm.StartPosition = FormStartPosition.Manual;
                        frm.Location = settings.FormValue_Location;
                    }
                    else
                        frm.StartPosition = FormStartPosition.CenterParent;
                }
                DialogResult dr = frm.ShowDialog(owner);
                // Size and location are stored whatever the result, Cancel included.
                if (settings != null)
                {
                    settings.FormValue_Size = frm.Size;
                    settings.FormValue_Location = frm.Location;
                }
                if (dr == DialogResult.OK)
                {
                    // The caller's list is cleared and refilled in place, so other holders of the
                    // same reference see the new values. On Cancel it is left untouched.
                    if (returnvals == null)
                        returnvals = new List<string>();
                    returnvals.Clear();
                    returnvals.AddRange(frm.lbValues.SelectedItems.Cast<string>());
                }
                return dr;
            }
        }
    }
}
