/*
 * Static WinForms helpers for the add-in's dialogs. They cover saving and restoring window
 * placement, in-cell ObjectListView editors, filling and selecting comboboxes through ComboItem
 * wrappers, message dialogs, the clipboard, recoloring and scaling images, and fixes for theming
 * and Windows 11 quirks. Shared state is limited to ImageCache, which holds an original and a
 * brightened image per control name, and the "$RESIZED" Tag that AutoSizeColumns leaves on a list.
 * The combo helpers depend on each other through the exact ComboItem type argument:
 * FillComboWithEnum stores ComboItem<Enum>, and GetComboSelectedEnum and SelectComboValueEnum look
 * for exactly that type. Each edit-handler installer attaches four ObjectListView events per call,
 * and each event filters on one column index. The dialog helpers marshal to the owner's UI thread,
 * and the editors route their failures through ShowExceptionDialog.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Threading;
using System.Windows.Forms;

using BrightIdeasSoftware;

using Microsoft.Web.WebView2.Core;
using Microsoft.Win32;

using GardeFen.BaseAddin;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;

namespace GardeFen.DesignConfigAddin
{


    /// <summary>
    /// Declared static and non-generic, which C# requires for the extension methods below such as
    /// FlattenTree, GetVisibleScrollbars, MakeTransparent and AdjustImageByTheme.
    /// </summary>
    static class UIUtil
    {
        #region Native

        /// <summary>
        /// Unit labels for FormatSize, where index n means the byte count was divided by 2 to the
        /// power 10n, so index 2 is MB.
        /// </summary>
        private static readonly string[] UNITS = new string[] { "B", "KB", "MB", "GB", "TB", "PB", "EB" };
        /// <summary>
        /// Shared by every AdjustImageByTheme overload. A control name maps to the first image seen
        /// for it, and name + "_BRIGHT" maps to its brightened copy. Entries last until
        /// ClearImageCache, and controls with the same Name share entries.
        /// </summary>
        private static Dictionary<string, Image> ImageCache = new Dictionary<string, Image>();

        private const int LVM_FIRST = 0x1000;
        private const int LVM_SCROLL = (LVM_FIRST + 20);
        /// <summary>
        /// Index handed to GetWindowLong to read a window's style bits. WS_VSCROLL and WS_HSCROLL
        /// below are the flags GetControlVisibleScrollbars tests in that value.
        /// </summary>
        private const int GWL_STYLE = (-16);
        private const int WS_VSCROLL = 0x00200000;
        private const int WS_HSCROLL = 0x00100000;

        /// <summary>
        /// There are two SendMessage declarations: this public one takes Int32 message parameters
        /// and the private one below takes IntPtr, and C# picks between them by argument types.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern IntPtr SendMessage(IntPtr hWnd, Int32 msg, Int32 wParam, Int32 lParam);

        /// <summary>
        /// ListView_CellToolTipShowing and ThemeListViewFix pass empty strings for both theme
        /// names, which turns visual styles off for that window handle.
        /// </summary>
        [DllImport("uxtheme.dll", CharSet = CharSet.Unicode)]
        public extern static Int32 SetWindowTheme(IntPtr hWnd, String pszSubAppName, String pszSubIdList);

        [DllImport("user32")]
        private extern static IntPtr SendMessage(IntPtr Handle, int msg, IntPtr wParam, IntPtr lParam);

        /// <summary>
        /// Used by GetControlVisibleScrollbars to read the style bits of a control's native window.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true)]
        static extern int GetWindowLong(IntPtr hWnd, int nIndex);

        #endregion Native

        /// <summary>
        /// Restores a Dialog to its memorized state. We need this because Maximized windows
        /// by default use the non-maximized coordinates, so if you maximize a Window and try to
        /// restore the last position the Window just comes up non-maximized.
        /// WindowState.Maximized flag can be input by the user or memorized from the Ui Elements
        /// original position
        /// </summary>
        public static void RestoreSizeAndLocation(Form form, Point? location, Size? size, bool? maximized)
        {
            if (form == null) return;

            // A location counts as given only when both X and Y are nonzero, so (0, 120) is
            // treated like no value and Windows picks the position. StartPosition must be Manual
            // or the form would ignore the assigned Location when shown.
            if (location.HasValue && (location.Value.X != 0 && location.Value.Y != 0))
            {
                form.Location = location.Value;
                form.StartPosition = FormStartPosition.Manual;
            }
            else
                form.StartPosition = FormStartPosition.WindowsDefaultLocation;

            // Sizes of 100 pixels or less in either direction are ignored, so a stored 80x400
            // leaves the form at its designed size.
            if (size != null && (size.Value.Width > 100 && size.Value.Height > 100))
                form.Size = size.Value;

            // The form's screen is tested with a 10 pixel margin on every side. A saved corner at
            // (5000, 0) on a single 1920-wide screen falls outside -10..1930, so the form moves to
            // (0,0) and centers on its parent instead.
            Screen s = Screen.FromControl(form);
            Rectangle r = s.Bounds; r.Inflate(10, 10);

            // make sure form is  on Screen
            if (s == null || !r.Contains(form.Location))
            {
                form.Location = new Point(0, 0);
                form.StartPosition = FormStartPosition.CenterParent;
            }
            // Maximizing comes last so the Location and Size assigned above become the bounds the
            // window returns to when it is restored from maximized.
            if (maximized.HasValue && maximized == true)
            {
                form.WindowState = FormWindowState.Maximized;
            }
        }

        /// <summary>
        /// Saves the position of a form to persistance fields. Maximized state changes the location and size
        /// to Restored position and is retruned via retMaximzed  boolean which can be saved for restore via
        /// RestorePosition.
        /// </summary>
        public static void SaveSizeAndLocation(Form form, ref Point location, ref Size size, ref bool maximized)
        {
            if (form == null) return;


            // While the form is maximized, location and size are left as the caller had them, so
            // the last normal bounds survive and only the flag changes. RestoreSizeAndLocation
            // then applies those bounds and maximizes on top of them.
            if (form.WindowState == FormWindowState.Maximized)
            {
                maximized = true;
            }
            else
            {
                maximized = false;
                location = form.Location;
                size = form.Size;
            }
        }

        /// <summary>
        /// Applies only the FormInfo fields that are set, in this order: bounds, start position,
        /// window state. WindowState is therefore assigned after the bounds it will restore to.
        /// TopMost is only ever switched on here, never off, and an empty caption leaves the form's
        /// Text as it was.
        /// </summary>
        public static void RestoreSizeAndLocation(Form form, FormInfo forminfo)
        {
            if (form == null) return;

            if (forminfo.location.HasValue)
            {
                form.Location = forminfo.location.Value;
            }
            if (forminfo.size.HasValue)
            {
                form.Size = forminfo.size.Value;
            }
            if (forminfo.startpos.HasValue)
            {
                form.StartPosition = forminfo.startpos.Value;
            }
            if (forminfo.winstate.HasValue)
            {
                form.WindowState = forminfo.winstate.Value;
            }
            if (forminfo.icon != null)
            {
                form.Icon = forminfo.icon;
            }
            if (!string.IsNullOrEmpty(forminfo.caption))
            {
                form.Text = forminfo.caption;
            }
            if (forminfo.topmost)
            {
                form.TopMost = true;
            }
        }

        public static void SaveSizeAndLocation(Form form, ref FormInfo forminfo)
        {
            if (form == null) return;

            // Bounds are captured only in the Normal state, so a minimized or maximized form keeps
            // the previously saved location and size while winstate records its current state.
            if (form.WindowState == FormWindowState.Normal)
            {
                forminfo.location = form.Location;
                forminfo.size = form.Size;
            }
            forminfo.winstate = form.WindowState;
            // just in case
            forminfo.modified = true;
        }

        /// <summary>
        /// Fix header columns text not centered bug (https://stackoverflow.com/a/56874828/6033596)
        /// </summary>
        public static void FixHeaderAlignement(ListView lv)
        {
            // With OwnerDraw on, the ListView raises all three draw events, so the item and
            // subitem handlers below must hand drawing back through DrawDefault or the rows would
            // not be painted.
            lv.OwnerDraw = true;
            lv.DrawColumnHeader += (sender, e) =>
            {
                ListView lvs = (ListView)sender;

                // The header background uses the Menu system brush with a GradientInactiveCaption
                // border. The column text is centered both ways in the list's font and is always
                // drawn in black.
                e.Graphics.FillRectangle(SystemBrushes.Menu, e.Bounds);
                e.Graphics.DrawRectangle(SystemPens.GradientInactiveCaption, new Rectangle(e.Bounds.X, 0, e.Bounds.Width, e.Bounds.Height));

                string txt = lvs.Columns[e.ColumnIndex].Text;
                var flags = TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter;
                TextRenderer.DrawText(e.Graphics, txt, lvs.Font, e.Bounds, Color.Black, flags);
            };
            lv.DrawItem += (sender, e) =>
            {
                e.DrawDefault = true;
            };

            lv.DrawSubItem += (sender, e) =>
            {
                e.DrawDefault = true;
            };
        }
        /// <summary>
        /// ObjectListView6 BUG !
        /// https://stackoverflow.com/questions/69847771/objectlistview-6-8-0-prevent-column-overlap
        /// </summary>
        public static void AutoSizeColumns(ObjectListView olv, ColumnHeaderAutoResizeStyle style, bool HighDPI)
        {
            // In high DPI mode the padding below is applied once per list: the "$RESIZED" string
            // in Tag marks a list already handled and replaces whatever Tag held. Without high
            // DPI, every call simply auto-resizes the columns.
            if (HighDPI && (string)olv.Tag == "$RESIZED") return;

            olv.AutoResizeColumns(style);

            if (HighDPI)
            {
                olv.Tag = "$RESIZED";
                int pad = 5;
                // Each column that does not fill free space grows 5 pixels. A column pinned to one
                // width (MinimumWidth equal to MaximumWidth and above 0) also has both limits
                // raised: a 30 pixel pin becomes 37 and a 60 pixel pin becomes 65.
                for (int idx = 0; idx < olv.Columns.Count; idx++)
                {
                    var column = (OLVColumn)olv.Columns[idx];
                    if (column.FillsFreeSpace)
                        continue;
                    column.Width += pad;
                    if (column.MinimumWidth > 0 && column.MaximumWidth == column.MinimumWidth)
                    {
                        if (column.MaximumWidth < 40)
                        {
                            column.MinimumWidth += pad + 2;
                            column.MaximumWidth += pad + 2;
                        }
                        else
                        {
                            column.MinimumWidth += pad;
                            column.MaximumWidth += pad;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Reads WS_HSCROLL and WS_VSCROLL from the native window style and combines them into a
        /// ScrollBars value, so a style with only WS_VSCROLL gives Vertical. Reading Handle creates
        /// the window if none exists yet.
        /// </summary>
        private static ScrollBars GetControlVisibleScrollbars(Control ctl)
        {
            var style = GetWindowLong(ctl.Handle, GWL_STYLE);
            bool hasHScroll = (style & WS_HSCROLL) != 0;
            bool hasVScroll = (style & WS_VSCROLL) != 0;
            if (hasHScroll)
                return hasVScroll ? ScrollBars.Both : ScrollBars.Horizontal;
            else
                return hasVScroll ? ScrollBars.Vertical : ScrollBars.None;
        }
        /// <summary>
        /// ListView is not a ScrollableControl, so its scroll state comes from the native style
        /// bits instead of the HorizontalScroll and VerticalScroll properties the next overload
        /// uses.
        /// </summary>
        public static ScrollBars GetVisibleScrollbars(this ListView lv)
        {
            if (lv == null)
            {
                throw new ArgumentNullException(nameof(lv));
            }
            return GetControlVisibleScrollbars(lv);
        }
        public static ScrollBars GetVisibleScrollbars(this ScrollableControl ctl)
        {
            if (ctl == null)
            {
                throw new ArgumentNullException(nameof(ctl));
            }

            // Uses only the managed scroll properties of ScrollableControl, with no native call.
            if (ctl.HorizontalScroll.Visible)
                return ctl.VerticalScroll.Visible ? ScrollBars.Both : ScrollBars.Horizontal;
            else
                return ctl.VerticalScroll.Visible ? ScrollBars.Vertical : ScrollBars.None;
        }
        /// <summary>
        /// ObjectListView derives from ListView, so this call resolves to the window-style
        /// overload.
        /// </summary>
        public static bool IsVerticalScrollBarVisible(this ObjectListView olv)
        {
            var scrollbars = olv.GetVisibleScrollbars();
            return scrollbars == ScrollBars.Vertical || scrollbars == ScrollBars.Both;
        }
        /// <summary>
        /// Workaround for weird ImageList resizing problem
        /// https://stackoverflow.com/a/16879946/6033596
        /// </summary>
        public static void FixTreeImageList(TreeView tv, ImageList imgListSrc, bool HighDpiMode)
        {
            // Each source image is copied onto a blank transparent bitmap of fixed slot size at a
            // fixed offset: 30x24 at (6,0) in high DPI mode, 22x16 at (6,2) otherwise. The
            // TreeView gets a new ImageList with the same keys, so nodes' ImageKey values keep
            // working. The source list is not changed.
            Point loc;
            Size size;
            if (HighDpiMode)
            {
                loc = new Point(6, 0);
                size = new Size(30, 24);
            }
            else
            {
                loc = new Point(6, 2);
                size = new Size(22, 16);
            }
            tv.ImageList = new ImageList() { ImageSize = size };
            foreach (var key in imgListSrc.Images.Keys)
            {
                Bitmap bmp = new Bitmap(size.Width, size.Height);
                var g = Graphics.FromImage(bmp);
                // The image is drawn at a point, not fitted to the slot, so any part reaching past
                // the slot edges is cut off rather than scaled.
                g.DrawImage(imgListSrc.Images[key], loc);
                g.Dispose();
                tv.ImageList.Images.Add(key, bmp);
            }
        }
        public static IEnumerable<TreeNode> FlattenTree(this TreeView tv)
        {
            return FlattenTree(tv.Nodes);
        }
        /// <summary>
        /// Lazily yields the collection's own nodes first, then the flattened subtree of each of
        /// them in turn. For roots A (with child A1) and B the order is A, B, A1, which is not
        /// depth-first. The tree is read during enumeration, so changes made before it finishes are
        /// seen.
        /// </summary>
        public static IEnumerable<TreeNode> FlattenTree(this TreeNodeCollection coll)
        {
            return coll.Cast<TreeNode>()
                .Concat(coll.Cast<TreeNode>().
                SelectMany(x => FlattenTree(x.Nodes)));
        }
        /// <summary>
        /// Searches a TreeView's Nodes' Text properties for a specified string.
        /// </summary>
        /// <param name="tv">TreeView control to search.</param>
        /// <param name="search">String to search for.</param>
        /// <returns>Array of TreeNodes.</returns>
        public static TreeNode[] FindInTree(TreeView tv, string search)
        {
            // Matches are case-insensitive substrings of the node text. An empty search matches
            // every node, and a null search makes IndexOf throw ArgumentNullException.
            var rec = from r in tv.FlattenTree().Cast<TreeNode>()
                      where r.Text.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0
                      select r;

            return rec.ToArray();
        }
        /// <summary>
        /// Searches a ListView's Items' Text properties for a specified string.
        /// </summary>
        /// <param name="lv">List control to search.</param>
        /// <param name="search">String to search for.</param>
        /// <returns>Array of ListViewItems.</returns>
        public static ListViewItem[] FindInListView(ListView lv, string search)
        {
            // Only each item's own Text is searched, not its subitems. Empty and null searches
            // behave as in FindInTree.
            var rec = from r in lv.Items.Cast<ListViewItem>()
                      where r.Text.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0
                      select r;

            return rec.ToArray();
        }
        public static string FormatSize(long bytes)
        {
            int counter = 0;
            double number;
            counter = 0;
            // Stops at the first unit whose next threshold lies above the value. Example: 1536 is
            // not below 1024 (2^10) but is below 2^20, so counter is 1, 1536 / 1024 gives 1.5, and
            // the result is "1.5 KB". A value under 1024 stays in bytes, so 500 gives "500 B", and
            // the format keeps at most two decimals.
            for (; counter < UNITS.Length; counter++)
            {
                if ((ulong)bytes < (1UL << (counter + 1) * 10))
                    break;
            }
            number = (double)bytes / (ulong)(1L << counter * 10);
            return string.Format("{0:0.##} {1}", number, UNITS[counter]);
        }
        public static string FormatTable(string[][] table)
        {
            // Each row becomes its cells joined by tab characters followed by Environment.NewLine,
            // the last row included. A null table returns the empty string, and rows {"a","b"} and
            // {"c"} give "a", tab, "b", newline, "c", newline.
            string txt = string.Empty;
            if (table == null) return txt;

            foreach (var row in table)
            {
                txt += string.Join("\t", row) + Environment.NewLine;
            }
            return txt;
        }

        public static void MakeToolTipOwnerDraw(this ToolStrip toolStrip)
        {
            // ToolStrip does not expose its tooltip publicly, so it is read through the non-public
            // "ToolTip" instance property (Mono's ToolStrip has none: its tooltips stay plainly drawn).
            var toolTip = toolStrip.GetType().GetProperty("ToolTip", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(toolStrip) as ToolTip;
            if (toolTip != null) MakeToolTipOwnerDraw(toolTip);
        }

        public static void MakeToolTipOwnerDraw(this ToolTip toolTip)
        {
            // OwnerDraw makes the tooltip raise Draw, which ToolTip_OwnerDraw answers. Calling
            // this twice on one tooltip subscribes the handler twice.
            toolTip.OwnerDraw = true;
            toolTip.Draw += ToolTip_OwnerDraw;
        }
        public static void ToolTip_OwnerDraw(object sender, DrawToolTipEventArgs e)
        {
            // Draws the stock background and border, then the text with TextBoxControl formatting.
            e.DrawBackground();
            e.DrawBorder();
            e.DrawText(TextFormatFlags.TextBoxControl);
        }

        /// <summary>
        /// The shorter overloads forward with values and OnShowDropDown set to null. With this one,
        /// OnValuesFill has to be supplied or the fill step receives a null array.
        /// </summary>
        public static void AddDropDownEditHandler(ObjectListView olv, int colindex, bool writable, Action<CellEditEventArgs> OnEditCommit, Func<CellEditEventArgs, object[]> OnValuesFill)
        {
            AddDropDownEditHandler(olv, colindex, writable, OnEditCommit, OnValuesFill, null, null);
        }
        public static void AddDropDownEditHandler(ObjectListView olv, int colindex, bool writable, Action<CellEditEventArgs> OnEditCommit, Func<CellEditEventArgs, object[]> OnValuesFill, object[] values)
        {
            AddDropDownEditHandler(olv, colindex, writable, OnEditCommit, OnValuesFill, values, null);
        }
        /// <summary>
        /// Wires four ObjectListView events for one column, and every handler first compares the
        /// column index, so several columns of one list can each get their own call.
        /// CellEditStarting builds a ComboBox editor over the cell, CellEditFinishing writes the
        /// choice into the row object and redraws the row, and CellEditFinished calls OnEditCommit
        /// when the value changed. Calling this twice for the same column attaches every handler
        /// twice.
        /// </summary>
        public static void AddDropDownEditHandler(ObjectListView olv, int colindex, bool writable, Action<CellEditEventArgs> OnEditCommit, Func<CellEditEventArgs, object[]> OnValuesFill, object[] values, Func<CellEditEventArgs, bool> OnShowDropDown)
        {
            // start the editing process for appropriate column
            olv.CellEditStarting += (sender, e) =>
            {
                try
                {
                    if (!(e.Column.Index == colindex)) return;

                    // OnShowDropDown can veto editing for a particular row: returning false
                    // cancels the edit, so no editor appears.
                    if (OnShowDropDown != null)
                    {
                        if (!OnShowDropDown(e))
                        {
                            e.Cancel = true;
                            return;
                        }
                    }

                    // create combobox
                    var cmb = new ComboBox() { DropDownStyle = (writable ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList), Font = ((ObjectListView)sender).Font };
                    // Writable columns get an editable DropDown, so free text is accepted; others
                    // get DropDownList, so only listed items can be picked. Items come from
                    // OnValuesFill when it is given, else from the fixed values array. A null
                    // source makes AddRange throw, and the outer catch reports that through
                    // ShowExceptionDialog.
                    FixWindow11Combo(cmb);

                    // fill in items from any source you can think of
                    if (OnValuesFill == null)
                        cmb.Items.AddRange(values);
                    else
                        cmb.Items.AddRange(OnValuesFill(e));

                    // set combobox position and size
                    cmb.Bounds = e.CellBounds;

                    // preselect current value
                    int idx = -1;
                    // IndexOf compares with Equals, so the cell value must equal one of the items
                    // to be preselected; otherwise -1 leaves nothing selected. Any exception from
                    // the lookup also leaves -1.
                    try
                    {
                        idx = (e.Value != null && cmb.Items != null ? cmb.Items.IndexOf(e.Value) : -1);
                    }
                    catch (Exception) { }
                    // The selection is set before SelectedIndexChanged is hooked below, so this
                    // first assignment does not end the edit at once.
                    cmb.SelectedIndex = idx;
                    // For writable combos the cell value is also put into the text, which covers
                    // values missing from the list. The value is cast to string, so such columns
                    // need string values.
                    if (writable)
                        cmb.Text = (string)e.Value;

                    // when item selected with mouse or keys (i hate doing this) - finish editing
                    cmb.SelectedIndexChanged += (o, args) =>
                    {
                        ((ObjectListView)sender).FinishCellEdit();
                    };

                    // remember our new Windows and that's it
                    e.Control = cmb;
                }
                catch (Exception ex)
                {
                    // A failure while building the editor is shown in a dialog instead of escaping
                    // into ObjectListView's event.
                    ShowExceptionDialog(olv, ex);
                }
            };

            // validate data (this is pretty dummy, might be useful if you allow writing in combobox)
            olv.CellEditValidating += (sender, e) =>
            {
                // Only the column test runs here; nothing is validated.
                if (!(e.Column.Index == colindex)) return;
            };

            // finally put value to model and refresh ui
            olv.CellEditFinishing += (sender, e) =>
            {
                if (!(e.Column.Index == colindex)) return;

                // Writable combos give their Text, others their SelectedItem, which is null when
                // nothing is picked. PutValue stores the result in the row object through the
                // column, and RefreshObject redraws that row.
                if (e.Control != null && e.Control is ComboBox)
                {
                    var cmb = (ComboBox)e.Control;
                    dynamic value = null;
                    if (writable)
                        value = cmb.Text;
                    else
                        value = cmb.SelectedItem;

                    e.NewValue = value;
                    e.Column.PutValue(e.RowObject, e.NewValue);
                    ((ObjectListView)sender).RefreshObject(e.RowObject);
                }
            };

            olv.CellEditFinished += (sender, e) =>
            {
                if (!(e.Column.Index == colindex)) return;

                // Both values are typed object, so == compares references. The callback is skipped
                // only when the same instance comes back, and a separately boxed number or a new
                // string with equal content still counts as changed.
                if (e.NewValue == e.Value)
                    return;

                if (OnEditCommit != null) OnEditCommit(e);
            };
        }

        /// <summary>
        /// Uses the same four-event scheme as AddDropDownEditHandler, but the editor comes from
        /// OnControlCreation, and a null return cancels the edit. The finished value is always the
        /// control's Text, a string, whatever the column's type.
        /// </summary>
        public static void AddCustomControlEditHandler(ObjectListView olv, int colindex, Func<CellEditEventArgs, Control> OnControlCreation, Action<CellEditEventArgs> OnEditCommit)
        {
            // start the editing process for appropriate column
            olv.CellEditStarting += (sender, e) =>
            {
                try
                {
                    var olvSource = (ObjectListView)sender;
                    if (!(e.Column.Index == colindex)) return;

                    // create control
                    Control ctrl = OnControlCreation(e);
                    if (ctrl == null)
                    {
                        e.Cancel = true;
                        return;
                    }

                    // The editor takes the list's font and the exact cell bounds, and starts with
                    // the cell value cast to string as its text.
                    ctrl.Font = olvSource.Font;
                    // set combobox position and size
                    ctrl.Bounds = e.CellBounds;

                    // preselect current value
                    ctrl.Text = (string)e.Value;

                    // when item selected with mouse or keys (i hate doing this) - finish editing
                    if (ctrl is ComboBox)
                    {
                        ((ComboBox)ctrl).SelectedIndexChanged += (o, args) =>
                        {
                            ((ObjectListView)sender).FinishCellEdit();
                        };
                    }

                    // Return or Tab ends the edit through FinishCellEdit, and Handled stops the
                    // key from being processed further. ComboBox editors also end on any selection
                    // change.
                    ctrl.KeyDown += (o, args) =>
                    {
                        if (args.KeyCode == Keys.Return || args.KeyCode == Keys.Tab)
                        {
                            args.Handled = true;
                            olvSource.FinishCellEdit();
                        }
                    };

                    // remember our new Control and that's it
                    e.Control = ctrl;
                }
                catch (Exception ex)
                {
                    ShowExceptionDialog(olv, ex);
                }
            };

            // validate data (this is pretty dummy, might be useful if you allow writing in combobox)
            olv.CellEditValidating += (sender, e) =>
            {
                if (!(e.Column.Index == colindex)) return;
            };

            // finally put value to model and refresh ui
            olv.CellEditFinishing += (sender, e) =>
            {
                try
                {
                    if (!(e.Column.Index == colindex)) return;

                    if (e.Control != null)
                    {
                        // The text is written to the model even if unchanged; the change test
                        // happens later, in CellEditFinished.
                        e.NewValue = e.Control.Text;
                        e.Column.PutValue(e.RowObject, e.NewValue);
                        ((ObjectListView)sender).RefreshObject(e.RowObject);
                    }
                }
                catch (Exception ex)
                {
                    ShowExceptionDialog(olv, ex);
                }
            };

            olv.CellEditFinished += (sender, e) =>
            {
                try
                {
                    if (!(e.Column.Index == colindex)) return;

                    // The same reference comparison as in AddDropDownEditHandler decides whether
                    // OnEditCommit runs. Exceptions from the callback are shown in a dialog rather
                    // than thrown into ObjectListView.
                    if (e.NewValue == e.Value)
                        return;

                    if (OnEditCommit != null) OnEditCommit(e);
                }
                catch (Exception ex)
                {
                    ShowExceptionDialog(olv, ex);
                }
            };
        }
        /// <summary>
        /// Installs a read-only enum picker for one column. FillComboWithEnum fills it with
        /// ComboItem&lt;Enum&gt; entries so GetComboSelectedEnum can read the choice back.
        /// allowempty adds a blank first entry, skipfirst drops the first enum value, and translate
        /// shows LanguageManager labels.
        /// </summary>
        public static void AddEnumEditHandler(ObjectListView olv, int colindex, Action<CellEditEventArgs> OnEditCommit, Type enumType, bool allowempty, bool skipfirst, bool translate)
        {

            // start the editing process for appropriate column
            olv.CellEditStarting += (sender, e) =>
            {
                try
                {
                    if (!(e.Column.Index == colindex)) return;

                    // create combobox
                    var cmb = new ComboBox()
                    {
                        DropDownStyle = ComboBoxStyle.DropDownList,
                        Font = ((ObjectListView)sender).Font
                    };
                    FixWindow11Combo(cmb);
                    FillComboWithEnum(cmb, enumType, allowempty, skipfirst, translate);

                    // set combobox position and size
                    cmb.Bounds = e.CellBounds;

                    // preselect current value
                    if (e.Value != null)
                    {
                        // With translated labels, the current value is found by comparing each
                        // entry's label to the value's ToString text; without translation, by enum
                        // equality through SelectComboValue<Enum>. A null cell value leaves
                        // nothing selected.
                        if (translate)
                            SelectComboValueByLabel<Enum>(cmb, e.Value.ToString());
                        else
                            SelectComboValueEnum(cmb, (Enum)e.Value);
                    }

                    // when item selected with mouse or keys (i hate doing this) - finish editing
                    cmb.SelectedIndexChanged += (o, args) =>
                    {
                        ((ObjectListView)sender).FinishCellEdit();
                    };

                    // remember our new Windows and that's it
                    e.Control = cmb;
                }
                catch (Exception ex)
                {
                    ShowExceptionDialog(olv, ex);
                }
            };

            // validate data (this is pretty dummy, might be useful if you allow writing in combobox)
            olv.CellEditValidating += (sender, e) =>
            {
                if (!(e.Column.Index == colindex)) return;
            };

            // finally put value to model and refresh ui
            olv.CellEditFinishing += (sender, e) =>
            {
                if (!(e.Column.Index == colindex)) return;

                try
                {
                    if (e.Control != null && e.Control is ComboBox)
                    {
                        var cmb = (ComboBox)e.Control;
                        dynamic value = null;
                        // The blank entry is a ComboItem<object>, not ComboItem<Enum>, so picking
                        // it yields null, and null is written to the model.
                        value = GetComboSelectedEnum(cmb);
                        e.NewValue = value;
                        e.Column.PutValue(e.RowObject, e.NewValue);
                        ((ObjectListView)sender).RefreshObject(e.RowObject);
                    }
                }
                catch (Exception ex)
                {
                    ShowExceptionDialog(olv, ex);
                }
            };

            olv.CellEditFinished += (sender, e) =>
            {
                try
                {
                    if (!(e.Column.Index == colindex)) return;

                    if (e.NewValue == e.Value)
                        return;

                    if (OnEditCommit != null) OnEditCommit(e);
                }
                catch (Exception ex)
                {
                    ShowExceptionDialog(olv, ex);
                }
            };
        }

        public static void FixRegisterTextboxEdit()
        {
            // Registers with ObjectListView's static EditorRegistry, so from then on every
            // ObjectListView in the process edits string cells with this TextBox. Each call
            // registers again for typeof(string).
            ObjectListView.EditorRegistry.Register(typeof(string),
                            (model, column, value) =>
                            {
                                TextBox tb = new TextBox();
                                tb.KeyPress += (sender, e) =>
                                {
                                    // make sure <return> in TextBox works
                                    try
                                    {
                                        // Enter ('\r') and Escape (27) both end the edit through
                                        // FinishCellEdit, so Escape commits rather than cancels.
                                        // The ObjectListView-parent test limits this to an
                                        // in-place editor, Handled stops further key processing,
                                        // and any failure is swallowed.
                                        if (e.KeyChar == '\r' || e.KeyChar == 27)
                                        {
                                            Control ctrl = (Control)sender;
                                            if (ctrl != null && ctrl.Parent != null && ctrl.Parent is ObjectListView)
                                            {
                                                e.Handled = true;
                                                ObjectListView olvParent = (ObjectListView)ctrl.Parent;
                                                olvParent.FinishCellEdit();
                                            }
                                        }
                                    }
                                    catch (Exception)
                                    {
                                    }
                                };
                                return tb;
                            }
                        );
        }

        public static List<T> GetSelectedValues<T>(ObjectListView olv)
        {
            List<T> list = new List<T>();
            // A null list gives an empty list. When ObjectListView reports a SelectedObject, only
            // that object is returned; otherwise every entry of SelectedObjects is returned. Each
            // object is cast to T, so a row of another type throws InvalidCastException.
            if (olv == null) return new List<T>();
            if (olv.SelectedObject != null)
            {
                list.Add((T)olv.SelectedObject);
                return list;
            }
            if (olv.SelectedObjects != null)
                foreach (var sel in olv.SelectedObjects)
                {
                    list.Add((T)sel);
                }
            return list;
        }
        public static T[] GetTypedObjects<T>(ObjectListView olv)
        {
            // OfType skips rows that are not T, null ones included, unlike the cast in
            // GetSelectedValues.
            return olv.Objects.OfType<T>().ToArray();
        }

        public static void FixTooltipTheme(ObjectListView ovl)
        {
            // The subscription is one-shot: the handler unthemes the tooltip window on its first
            // run and then detaches itself.
            ovl.CellToolTipShowing += ListView_CellToolTipShowing;
        }

        private static void ListView_CellToolTipShowing(object sender, ToolTipShowingEventArgs e)
        {
            // Empty theme names switch visual styles off for the cell tooltip window.
            SetWindowTheme(e.ToolTipControl.Handle, "", "");
            // Be nice and only do this once -- without this, we'll be repeatedly
            // calling it back when the user moves from cell to cell in the OLV
            ((ObjectListView)sender).CellToolTipShowing -= ListView_CellToolTipShowing;
        }
        public static bool IsWebView2Installed()
        {
            bool result = false;
            try
            {
                // GetAvailableBrowserVersionString returns the installed WebView2 runtime version.
                // An exception (it throws when no runtime is found) or a blank string gives false,
                // and the message only goes to the console.
                string browserVersion = CoreWebView2Environment.GetAvailableBrowserVersionString();
                result = !String.IsNullOrWhiteSpace(browserVersion);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
            return result;
        }

        public static void SetWebBrowserFeatures()
        {
            if (LicenseManager.UsageMode != LicenseUsageMode.Runtime) return; // don't do it at design time

            // Writes DWORD values under the current user's FeatureControl keys, which the Internet
            // Explorer based WebBrowser control consults for processes of the given executable
            // name. The name is the file name of the process main module, so the settings cover
            // the whole host executable, not only this add-in. GetBrowserEmulationMode can throw,
            // and then no value is written.
            string exe = System.IO.Path.GetFileName(Process.GetCurrentProcess().MainModule.FileName);
            string path = @"HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main\FeatureControl\";

            Registry.SetValue(path + "FEATURE_BROWSER_EMULATION", exe, GetBrowserEmulationMode(), RegistryValueKind.DWord);
            Registry.SetValue(path + "FEATURE_ENABLE_CLIPCHILDREN_OPTIMIZATION", exe, 1, RegistryValueKind.DWord);
            Registry.SetValue(path + "FEATURE_AJAX_CONNECTIONEVENTS", exe, 1, RegistryValueKind.DWord);
            Registry.SetValue(path + "FEATURE_GPU_RENDERING", exe, 1, RegistryValueKind.DWord);
            Registry.SetValue(path + "FEATURE_WEBOC_DOCUMENT_ZOOM", exe, 1, RegistryValueKind.DWord);
            // https://stackoverflow.com/questions/44658246/mouse-not-working-on-html-select-element-in-wpf-webbrowser
            Registry.SetValue(path + "FEATURE_NINPUT_LEGACYMODE", exe, 0, RegistryValueKind.DWord);
        }
        private static UInt32 GetBrowserEmulationMode()
        {
            int ieversion = 0;
            // Reads svcVersion first and Version as a fallback, and throws when both are missing.
            // The major number picks the emulation value: 7 through 11 give 7000 through 11000,
            // and anything above 11 gives 11000. For example "11.0.x" yields 11 and therefore
            // 11000.
            using (var ieKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Internet Explorer",
                   RegistryKeyPermissionCheck.ReadSubTree,
                   RegistryRights.QueryValues))
            {
                var version = ieKey.GetValue("svcVersion");
                if (null == version)
                {
                    version = ieKey.GetValue("Version");
                    if (null == version)
                        throw new ApplicationException("Microsoft Internet Explorer is required!");
                }
                // If the text before the first dot is not a number, TryParse leaves ieversion at
                // 0, and the check below throws the unsupported-version error.
                int.TryParse(version.ToString().Split('.')[0], out ieversion);
            }

            if (ieversion < 7)
            {
                throw new ApplicationException("Unsupported version of Microsoft Internet Explorer!");
            }

            UInt32 mode = 11000;
            switch (ieversion)
            {
                case 7:
                    mode = 7000;
                    break;
                case 8:
                    mode = 8000;
                    break;
                case 9:
                    mode = 9000;
                    break;
                case 10:
                    mode = 10000;
                    break;
                case 11:
                    mode = 11000;
                    break;
                default:
                    mode = 11000;
                    break;
            }
            return mode;
        }


        public static void FixWindow11Combo(ComboBox cmb)
        {
            // On Windows 11 the combo is drawn flat. Every call subscribes Cmb_DropDownClosed, so
            // calling this twice on one combo runs the handler twice per close.
            if (cmb != null)
            {
                if (OsUtils.IsRunningOnWidows11)
                    cmb.FlatStyle = FlatStyle.Flat;
            }
            cmb.DropDownClosed += Cmb_DropDownClosed;
        }
        /// <summary>
        /// Windows 11 patch for ComboBox open/close
        /// </summary>
        private static void Cmb_DropDownClosed(object sender, EventArgs e)
        {
            // For the in-cell editors above, this hides the editor right after a pick, while
            // FinishCellEdit itself runs from SelectedIndexChanged. Sleep(1) and DoEvents then let
            // pending window messages, including repaints, run before returning.
            ComboBox cmb = (ComboBox)sender;
            cmb.Visible = false; // aggressive but is the only way i've found to remove the obnoxious Win11 highlight when done selecting an item
            Thread.Sleep(1);
            Application.DoEvents();
        }
        /// <summary>
        /// Add a ComboBoxEx Item based on passed values.
        /// </summary>
        /// <param name="cmb">ComboBox</param>
        /// <param name="label">Text to display</param>
        /// <param name="value">Object that will be stored as Tag</param>
        public static void AddToCombo<T>(ComboBox cmb, string label, T value)
        {
            // Wraps label and value in ComboItem<T>, with T inferred from the value's compile-time
            // type. An Enum-typed variable therefore gives ComboItem<Enum> and a concrete enum
            // gives ComboItem of that enum, and the lookups below match only the exact T. A null
            // combo is ignored.
            if (cmb != null)
                cmb.Items.Add(new ComboItem<T>(label, value));
        }
        public static void AddToComboTS<T>(ToolStripComboBox cmb, string label, T value)
        {
            if (cmb != null)
                cmb.Items.Add(new ComboItem<T>(label, value));
        }
        public static void InsertToCombo<T>(ComboBox cmb, string label, T value, int index)
        {
            // Insert shifts later items down, and an index outside 0..Count throws
            // ArgumentOutOfRangeException.
            if (cmb != null)
                cmb.Items.Insert(index, new ComboItem<T>(label, value));
        }
        /// <summary>
        /// Returns the Enum Tag value of the currently selected item in a combobox. So if you
        /// load the combo with Enum items, you can call this method to retrieve that enum
        /// value easily.
        /// </summary>
        /// <param name="cmb"></param>
        /// <returns></returns>
        public static Enum GetComboSelectedEnum(ComboBox cmb)
        {
            Enum res = null;

            // Only ComboItem<Enum> entries produce a value. The blank entry, plain strings and
            // items typed with a concrete enum all return null.
            if (cmb == null || cmb.SelectedItem == null)
                return null;

            if (cmb.SelectedItem is ComboItem<Enum>)
            {
                var item = cmb.SelectedItem as ComboItem<Enum>;
                res = item.Value;
            }

            return res;
        }
        public static string GetComboSelectedEnumAsString<T>(ComboBox cmb) where T : Enum
        {
            // With no selection the result is the empty string. When the selected item is not a
            // ComboItem<Enum>, default(T) is formatted instead: the name of T's zero member, or
            // "0" if no member has value 0.
            if (cmb == null || cmb.SelectedItem == null)
                return string.Empty;
            return GetComboSelectedEnum<T>(cmb).ToString();
        }

        /// <summary>
        /// Returns the Enum Tag value of the currently selected item in a combobox. So if you
        /// load the combo with Enum items, you can call this method to retrieve that enum
        /// value easily.
        /// </summary>
        /// <param name="cmb"></param>
        /// <returns></returns>
        public static T GetComboSelectedEnum<T>(ComboBox cmb) where T : Enum
        {
            Enum res = null;

            if (cmb == null || cmb.SelectedItem == null)
                return default(T);

            if (cmb.SelectedItem is ComboItem<Enum>)
            {
                var item = cmb.SelectedItem as ComboItem<Enum>;
                res = item.Value;
            }

            // The stored Enum is unboxed to T, which throws InvalidCastException when the item
            // holds a different enum type.
            return res == null ? default(T) : (T)res;
        }

        public static T GetComboSelectedValue<T>(ComboBox cmb)
        {
            T res = default(T);

            if (cmb == null || cmb.SelectedItem == null)
                return default(T);

            // Matches only ComboItem<T> with exactly this T. Any other item returns default(T),
            // including the blank ComboItem<object> the fill helpers add.
            if (cmb.SelectedItem is ComboItem<T>)
            {
                var item = cmb.SelectedItem as ComboItem<T>;
                res = item.Value;
            }

            return res;
        }
        /// <summary>
        /// ToolStripComboBox twin of GetComboSelectedValue, with the same matching rule.
        /// </summary>
        public static T GetComboSelectedValueTS<T>(ToolStripComboBox cmb)
        {
            T res = default(T);

            if (cmb == null || cmb.SelectedItem == null)
                return default(T);

            if (cmb.SelectedItem is ComboItem<T>)
            {
                var item = cmb.SelectedItem as ComboItem<T>;
                res = item.Value;
            }

            return res;
        }
        public static T GetComboItemEnum<T>(ComboBox cmb, int idx) where T : Enum
        {
            // Unchecked access: idx must be in range, and the item there must be ComboItem<T> with
            // exactly this T, or the cast throws.
            var item = (ComboItem<T>)cmb.Items[idx];
            return item.Value;
        }
        /// <summary>
        /// Selects an item in the combobox based on the Value tag, which has to match the passed in value.
        /// </summary>
        /// <param name="cmb">Combobox to modify</param>
        /// <param name="value">Value to look for and select</param>
        /// <returns>true if a match is found</returns>
        public static bool SelectComboValue(ComboBox cmb, object value)
        {
            bool found = false;

            // A null or empty combo returns false without touching the selection, and a null value
            // clears the selection. When nothing matches, the old selection stays and false is
            // returned.
            if (cmb == null || cmb.Items.Count == 0)
                return false;

            if (value == null)
            {
                cmb.SelectedIndex = -1;
                return false;
            }

            foreach (object item in cmb.Items)
            {
                // Each item is tested as a non-generic ComboItem, then as ComboItem<Enum>, then as
                // a plain string, all by Equals against the value. The first match is selected and
                // ends the search.
                if (item is ComboItem)
                {
                    var comboItem = item as ComboItem;
                    if (comboItem.Value.Equals(value))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
                if (item is ComboItem<Enum>)
                {
                    var comboItem = item as ComboItem<Enum>;
                    if (comboItem.Value.Equals(value))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
                else if (item is string) // Might be dangerous if T object ToString == item
                {
                    if (item.Equals(value))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
            }

            return found;
        }
        public static bool SelectComboValueEnum(ComboBox cmb, Enum value)
        {
            // Passing Enum as T makes SelectComboValue<T> look for ComboItem<Enum> entries, the
            // kind FillComboWithEnum creates.
            return SelectComboValue<Enum>(cmb, value);
        }
        public static bool SelectComboValueEnumAsString<T>(ComboBox cmb, string value) where T : struct, Enum
        {
            T parsed = default(T);
            // Parsing is case-sensitive and also accepts numeric text, so "2" gives the value 2
            // whether or not a member has it. Null, empty or unparsable text clears the selection
            // and returns false.
            if (string.IsNullOrEmpty(value) || !Enum.TryParse(value, out parsed))
            {
                cmb.SelectedIndex = -1;
                return false;
            }
            // The cast to Enum makes overload resolution pick SelectComboValue<Enum> over the
            // object overload.
            return SelectComboValue(cmb, (Enum)parsed);
        }

        public static bool SelectComboValueAsString<T>(ComboBox cmb, string value)
        {
            bool found = false;

            if (cmb == null || cmb.Items.Count == 0)
                return false;

            if (value == null)
            {
                cmb.SelectedIndex = -1;
                return false;
            }

            // Each item gets three tests in order: a ComboItem<T> whose value equals the string,
            // an item that itself equals it, and an item whose ToString equals it, which for
            // ComboItems means the label. After FillComboWithIndexedStrings(cmb, "P", ["Red"]),
            // with T = string, both "P1" (the value) and "Red" (the label) select the item.
            foreach (object item in cmb.Items)
            {
                if (item is ComboItem<T>)
                {
                    var comboItem = item as ComboItem<T>;
                    if (comboItem.Value.Equals(value))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
                if (item.Equals(value))
                {
                    cmb.SelectedItem = item;
                    found = true;
                    break;
                }
                if (item.ToString() == value)
                {
                    cmb.SelectedItem = item;
                    found = true;
                    break;
                }
            }

            return found;
        }
        public static bool SelectComboValue<T>(ComboBox cmb, T value)
        {
            bool found = false;

            if (cmb == null || cmb.Items.Count == 0)
                return false;

            if (value == null)
            {
                cmb.SelectedIndex = -1;
                return false;
            }

            // ComboItem<T> entries match by value and plain T items by Equals. Any other item
            // matches when its ToString equals value.ToString(), so SelectComboValue(cmb, 3) also
            // selects a string "3" or a ComboItem of another type labeled "3".
            foreach (object item in cmb.Items)
            {
                if (item is ComboItem<T>)
                {
                    var comboItem = item as ComboItem<T>;
                    if (comboItem.Value.Equals(value))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
                else if (item is T)
                {
                    if (item.Equals(value))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
                else if (item.ToString() == value.ToString())
                {
                    cmb.SelectedItem = item;
                    found = true;
                    break;
                }
            }

            return found;
        }
        public static bool SelectComboValueByLabel<T>(ComboBox cmb, string label)
        {
            bool found = false;

            if (cmb == null || cmb.Items.Count == 0)
                return false;

            if (label == null)
            {
                cmb.SelectedIndex = -1;
                return false;
            }

            // Matches ComboItem<T> entries by exact, case-sensitive label. Plain items of type T
            // are compared to the label with Equals, which for T = string compares text.
            // AddEnumEditHandler uses this for translated enum combos.
            foreach (object item in cmb.Items)
            {
                if (item is ComboItem<T>)
                {
                    var comboItem = item as ComboItem<T>;
                    if (comboItem.Label == label)
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
                else if (item is T)
                {
                    if (item.Equals(label))
                    {
                        cmb.SelectedItem = item;
                        found = true;
                        break;
                    }
                }
            }

            return found;
        }
        /// <summary>
        /// Loads a combo box with the values of a specified enum type.
        /// It uses ComboItem as the item and sets the Value to the Enum Value
        /// and uses Name as Text Property and Description if an
        /// Description Attribute exists.
        /// </summary>
        /// <param name="cmb">Combobox to fill</param>
        /// <param name="enumType">Type of the enum to load</param>
        public static void FillComboWithEnum(ComboBox cmb, Type enumType, bool allowempty, bool skipfirst, bool translate)
        {
            if (cmb == null)
                return;
            // The combo is cleared first, so each fill replaces the items rather than appending.
            // allowempty puts a blank ComboItem<object> with a null value at index 0.
            cmb.Items.Clear();
            if (allowempty) AddToCombo<object>(cmb, "", null);
            bool first = true;
            // Enum.GetValues returns members sorted by unsigned numeric value, so skipfirst drops
            // the member with the smallest value, which need not be the first one declared.
            foreach (Enum val in Enum.GetValues(enumType))
            {
                if (first && skipfirst)
                {
                    first = false;
                    continue;
                }
                if (translate)
                {
                    // The label comes from LanguageManager, with the enum name passed alongside
                    // the key. The stored value is the enum itself, so reading the choice back
                    // does not depend on the label text.
                    var lngkey = GardeFen.Managers.LanguageManager.GetLanguageKeyFromEnum(val);
                    var label = GardeFen.Managers.LanguageManager.LNG(lngkey, val.ToString());
                    // val is typed Enum, so every entry is a ComboItem<Enum>, the type
                    // GetComboSelectedEnum and SelectComboValueEnum look for.
                    AddToCombo(cmb, label, val);
                }

                else
                {
                    AddToCombo(cmb, val.ToString(), val);
                }
            }
        }

        public static void FillComboWithEnum<T>(ComboBox cmb, T[] values, bool allowempty, bool translate) where T : Enum
        {
            if (cmb == null)
                return;
            cmb.Items.Clear();
            if (allowempty) AddToCombo<object>(cmb, "", null);
            foreach (var enumVal in values)
            {
                // The cast to Enum keeps the entries ComboItem<Enum> rather than ComboItem<T>, so
                // this overload is read back with the same helpers as the Type-based one. Values
                // keep array order, and duplicates are kept.
                var val = (Enum)enumVal;
                if (translate)
                {
                    var lngkey = GardeFen.Managers.LanguageManager.GetLanguageKeyFromEnum(val);
                    var label = GardeFen.Managers.LanguageManager.LNG(lngkey, val.ToString());
                    AddToCombo(cmb, label, val);
                }
                else
                {
                    AddToCombo(cmb, val.ToString(), val);
                }
            }
        }
        public static void FillComboWithStrings(ComboBox cmb, List<string> values)
        {
            if (cmb == null)
                return;
            cmb.Items.Clear();
            // Adds raw strings, not ComboItems. GetComboSelectedValue<string> returns null for
            // them, while SelectComboValue<string> matches them as plain T items. A null list
            // throws NullReferenceException.
            foreach (string item in values)
            {
                cmb.Items.Add(item);
            }
        }
        public static void FillComboWithLabeledValues(ComboBox cmb, List<string> labels, List<string> values)
        {
            if (cmb == null)
                return;
            cmb.Items.Clear();
            // The combo is already cleared when a length mismatch throws, so on that error it is
            // left empty.
            if (values.Count != labels.Count)
                throw new ArgumentException("FillComboWithLabeledValues: values and labels list must have the same size.");
            for (int i = 0; i < values.Count; i++)
            {
                AddToCombo(cmb, labels[i], values[i]);
            }
        }
        public static void FillComboWithIndexedStrings(ComboBox cmb, string prefix, List<string> values)
        {
            if (cmb == null)
                return;

            cmb.Items.Clear();
            // Entries are numbered from 1 after the prefix, and the strings become labels: prefix
            // "Opt" with ["A","B"] gives A with value "Opt1" and B with value "Opt2".
            int x = 1;
            foreach (string item in values)
            {
                AddToCombo(cmb, item, prefix + x.ToString());
                x++;
            }
        }
        /// <summary>
        /// Fills a combobox with a list of objects of a given class.
        /// </summary>
        /// <typeparam name="T">type of object</typeparam>
        /// <param name="cmb">combobox to fill</param>
        /// <param name="objects">value to return for selected handler</param>
        /// <param name="NameAspectGetter">getter for text property, null for ToString</param>
        /// <param name="addEmptyValue"></param>
        public static void FillComboWithObjectList<T>(ComboBox cmb, List<T> objects, string NameAspectGetter, bool addEmptyValue)
        {
            if (cmb == null)
                return;
            Type myType = typeof(T);
            cmb.Items.Clear();
            if (addEmptyValue)
            {
                AddToCombo<object>(cmb, "", null);
            }
            foreach (T thing in objects)
            {
                var text = string.Empty;
                // The label is resolved in this order: a public property named NameAspectGetter,
                // then a public field of that name, then ToString, and an empty or null result
                // falls through to the next step. The member is cast to string, so a non-string
                // member throws InvalidCastException.
                if (!string.IsNullOrEmpty(NameAspectGetter))
                {
                    if (string.IsNullOrEmpty(text))
                    {
                        PropertyInfo prop = myType.GetProperty(NameAspectGetter);
                        if (prop != null)
                            text = (string)prop.GetValue(thing);
                    }
                    if (string.IsNullOrEmpty(text))
                    {
                        FieldInfo fld = myType.GetField(NameAspectGetter);
                        if (fld != null)
                            text = (string)fld.GetValue(thing);
                    }
                }

                if (string.IsNullOrEmpty(text))
                {
                    text = thing.ToString();
                }

                // Entries are ComboItem<T>, read back with GetComboSelectedValue<T>. The optional
                // blank entry is ComboItem<object> and reads back as default(T).
                AddToCombo(cmb, text, thing);
            }
        }

        /// <summary>
        /// ToolStripComboBox twin of FillComboWithObjectList, with the same label order and blank
        /// entry.
        /// </summary>
        public static void FillComboWithObjectListTS<T>(ToolStripComboBox cmb, List<T> objects, string NameAspectGetter, bool addEmptyValue)
        {
            if (cmb == null)
                return;
            Type myType = typeof(T);
            cmb.Items.Clear();
            if (addEmptyValue)
            {
                AddToComboTS<object>(cmb, "", null);
            }
            foreach (T thing in objects)
            {
                var text = string.Empty;
                if (!string.IsNullOrEmpty(NameAspectGetter))
                {
                    if (string.IsNullOrEmpty(text))
                    {
                        PropertyInfo prop = myType.GetProperty(NameAspectGetter);
                        if (prop != null)
                            text = (string)prop.GetValue(thing);
                    }
                    if (string.IsNullOrEmpty(text))
                    {
                        FieldInfo fld = myType.GetField(NameAspectGetter);
                        if (fld != null)
                            text = (string)fld.GetValue(thing);
                    }
                }

                if (string.IsNullOrEmpty(text))
                {
                    text = thing.ToString();
                }

                AddToComboTS(cmb, text, thing);
            }
        }

        /// <summary>
        /// Triggers when the User hits enter while in a TextBox, OR changes the focus away from the TB!
        /// </summary>
        public static void TextBoxEditCommit(TextBox tb, Action<TextBox> OnEditCommit)
        {
            // A missing callback is rejected up front because both handlers below call it without
            // checking.
            if (OnEditCommit == null) throw new ArgumentException("OnEditCommit delegate is mandatory.");
            EventHandler _OnEditCommit = (sender, e) =>
            {
                OnEditCommit(tb);
            };

            // <enter> -> Edit command
            tb.KeyDown += (sender, e) =>
            {
                if (e.KeyCode == Keys.Return || e.KeyCode == Keys.Tab)
                {
                    // LostFocus is detached around the call so that, if OnEditCommit moves focus
                    // away, the focus change does not run the commit a second time. It is
                    // reattached afterwards.
                    tb.LostFocus -= _OnEditCommit;
                    OnEditCommit(tb);
                    tb.LostFocus += _OnEditCommit;
                }
            };

            // leaving control -> Edit command
            tb.LostFocus += _OnEditCommit;
        }



        public static void SelectInTextBox(TextBox ctl, ref TextBox lastCtlFound, string textSearch)
        {
            // reset after last search
            if (lastCtlFound != null)
            {
                // The previous match stops being highlighted once its box loses focus, and the ref
                // is cleared so this reset happens only once.
                lastCtlFound.HideSelection = true;
                lastCtlFound = null;
            }

            // abort if nothing to find
            if (ctl == null) return;
            // The search is case-insensitive under the invariant culture. A null textSearch
            // throws, and an empty one matches at position 0 with length 0.
            int startPos = ctl.Text.IndexOf(textSearch, StringComparison.InvariantCultureIgnoreCase);
            int length = textSearch.Length;

            // abort if not found
            if (startPos < 0)
                return;

            if (ctl != null || ctl is TextBoxWithButton)
            {
                // found, so do what it takes to select that in textbox
                ctl.HideSelection = false;
                // With HideSelection off, the highlight stays visible while focus is elsewhere,
                // such as in a search field. The box is remembered in lastCtlFound so the next
                // call can undo it.
                ctl.SelectionStart = startPos;
                ctl.SelectionLength = length;
                lastCtlFound = ctl;
            }

        }

        public static void IncrementString(ref string str)
        {
            // Adds 1 to the trailing number, or appends "1" when there is none: "Part9" becomes
            // "Part10" and "Part" becomes "Part1". An all-digit string loses leading zeros ("007"
            // becomes "8"), a tail beyond int range throws OverflowException, and null becomes
            // "1".
            var tail = GetNumericTrail(str);

            if (tail.Length <= 0) // No numerals
                str = str + "1";
            else
                str = (str.Substring(0, str.Length - tail.Length) + (int.Parse(tail) + 1));
        }

        /// <summary>
        /// Returns true if is a digit
        /// </summary>
        public static bool IsDigit(char c)
        {
            // Only ASCII 0 to 9 count, unlike char.IsDigit, which also accepts other Unicode
            // decimal digits.
            return "0123456789".Contains(c);
        }

        /// <summary>
        /// Returns the numeric portion of a string.
        /// </summary>
        public static string GetNumericTrail(string str)
        {
            // Null or empty input has no tail.
            if (string.IsNullOrEmpty(str)) return "";

            int idx = str.Length;
            // Walks back from the end while the characters are digits, stopping at the start of
            // the string. For "Part12" the walk stops at idx 4, so the tail is "12".
            while (idx > 0 && IsDigit(str[idx - 1]))
                idx--;

            if (idx <= 0) // Entire string is numeric (could specifically check for this and return "" but that seems okay to do)
                return str;

            return str.Substring(idx);
        }

        public static void ShowInfoDialog(IWin32Window owner, string message)
        {
            ShowInfoDialog(owner, message, "");
        }
        public static void ShowInfoDialog(IWin32Window owner, string message, string title)
        {
            ShowMessageDialog(owner, message, title, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static void ShowExceptionDialog(IWin32Window owner, Exception e)
        {
            string message = "";
            bool isValidation = false;

            // The exception is logged before anything is shown.
            SolidEdgeAddIn.LogDebug(e);

            // Types are compared exactly, so subclasses such as ArgumentNullException or
            // DirectoryNotFoundException fall to the default branch, which includes the stack
            // trace. ArgumentException counts as a validation message and gets a warning dialog
            // with no clipboard copy. Every other case copies the text to the clipboard and then
            // shows an error dialog.
            switch (e.GetType())
            {
                case Type _ when e.GetType() == typeof(ArgumentException):
                    message += e.Message;
                    isValidation = true;
                    break;
                case Type _ when e.GetType() == typeof(ApplicationException):
                    message += e.Message;
                    break;
                case Type _ when e.GetType() == typeof(System.IO.FileNotFoundException):
                    message += e.Message;
                    break;
                default:
                    message += CommonStrings.Exception_occurred + Environment.NewLine;
                    message += e.Message + Environment.NewLine;
                    message += "Stack Trace:" + Environment.NewLine + e.StackTrace;
                    break;
            }
            if (isValidation)
            {
                ShowWarningDialog(owner, message);
            }
            else
            {

                try
                {
                    // A copy failure does not stop the dialog, and SetClipboardData already
                    // swallows its own errors.
                    SetClipboardData(message);
                }
                catch (Exception) { }


                ShowMessageDialog(owner, message, "Design Configurator " + CommonStrings.Error.ToLower()
                    , MessageBoxButtons.OK, MessageBoxIcon.Error);

            }
        }

        public static void ShowWarningDialog(IWin32Window owner, string message)
        {
            ShowWarningDialog(owner, message, "");
        }
        public static void ShowWarningDialog(IWin32Window owner, string message, string title)
        {
            // An empty title becomes the localized Warning string.
            if (string.IsNullOrEmpty(title)) title = CommonStrings.Warning;

            ShowMessageDialog(owner, message, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        public static DialogResult ShowYesNoConfirmDialog(IWin32Window owner, string message, string title)
        {
            DialogResult ret = DialogResult.None;

            Control ctrlOwner = owner as Control;
            // From a worker thread, the method calls itself again on the owner's UI thread through
            // Invoke and returns that result. An owner that is not a Control is used directly on
            // the calling thread.
            if (ctrlOwner != null && ctrlOwner.InvokeRequired)
            {
                ret = (DialogResult)ctrlOwner.Invoke(new Func<DialogResult>(() => ShowYesNoConfirmDialog(owner,
                                message, title)));
            }
            else
            {
                ret = MessageBox.Show(owner, message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            }
            return ret;
        }
        public static DialogResult ShowYesNoCancelDialog(IWin32Window owner, string message, string title)
        {
            DialogResult ret = DialogResult.None;

            Control ctrlOwner = owner as Control;
            if (ctrlOwner != null && ctrlOwner.InvokeRequired)
            {
                ret = (DialogResult)ctrlOwner.Invoke(new Func<DialogResult>(() => ShowYesNoCancelDialog(owner,
                                message, title)));
            }
            else
            {
                ret = MessageBox.Show(owner, message, title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            }
            return ret;
        }

        public static void ShowCompilerResult(IWin32Window owner, CompilerResult cRes)
        {
            string title = CommonStrings.Compiler_Warnings;
            // The result's own ToString is the message text.
            string warnings = cRes.ToString();
            ShowWarningDialog(owner, warnings, title);
        }
        public static void ShowLicenseError(IWin32Window owner, int errCode)
        {
            // errCode is inserted into the localized License_CantAcquire format string.
            ShowWarningDialog(owner, string.Format(CommonStrings.License_CantAcquire, errCode.ToString()));
        }
        /// <summary>
        /// For testing/development purpose
        /// </summary>
        public static void ShowLicenseWarning(IWin32Window owner, string message)
        {
            ShowWarningDialog(owner, message, "Design Configurator License Warning");
        }
        public static void ShowUnderConstruction(IWin32Window owner, string function)
        {
            ShowWarningDialog(owner, "This function is under construction: " + Environment.NewLine + function);
        }
        public static void ShowMessageDialog(IWin32Window owner, string message, string title,
            MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            try
            {
                // An empty title gets the default. The call is marshaled to the owner's UI thread
                // like the Yes/No helpers, and the box is shown only in an interactive session.
                // Otherwise the WarningException thrown here is caught below, so nothing is shown.
                // Every exception ends in that catch, so callers never see one.
                if (string.IsNullOrEmpty(title)) title = "Design Configurator";
                Control ctrlOwner = owner as Control;
                if (ctrlOwner != null && ctrlOwner.InvokeRequired)
                {
                    ctrlOwner.Invoke(new Action(() => ShowMessageDialog(owner, message, title, buttons, icon)));
                }
                else
                {
                    if (!Environment.UserInteractive)
                    {
                        throw new WarningException(message);
                    }
                    MessageBox.Show(owner, message, title, buttons, icon);
                }
            }
            catch (Exception)
            {
            }
        }

        public static void ResizeImageList(this ImageList imageList, int newSize)
        {
            // The images are copied out by key, the size is changed, and the list is refilled, so
            // each image is re-added and scaled to newSize square; a 16 pixel list with newSize 24
            // ends up 24x24. The keys must be distinct, or Dictionary.Add throws.
            Dictionary<string, Image> imgs = new Dictionary<string, Image>();
            foreach (string k in imageList.Images.Keys)
            {
                imgs.Add(k, imageList.Images[k]);
            }

            imageList.ImageSize = new System.Drawing.Size(newSize, newSize);
            imageList.Images.Clear();
            foreach (string k in imgs.Keys)
            {
                imageList.Images.Add(k, imgs[k]);
            }
        }
        public static void ChangeFontSize(Control ctl, float delta)
        {
            // The new font keeps name and style and is built in points from SizeInPoints: 9 pt
            // with delta 1.5 gives 10.5 pt. A result of zero or less makes the Font constructor
            // throw ArgumentException.
            Font f = ctl.Font;
            float newSize = f.SizeInPoints;
            newSize += delta;
            var nf = new Font(f.Name, newSize, f.Style);
            ctl.Font = nf;
        }
        public static void SetClipboardData(string text)
        {
            try
            {
                // Clipboard calls need an STA thread, so the text is set on a dedicated STA
                // thread, and Join blocks until it is done; this works whatever apartment the
                // caller runs in. Errors inside and outside that thread are ignored.
                var thread = new Thread(() =>
                {
                    try
                    {
                        Clipboard.SetText(text);
                    }
                    catch (Exception) { }
                });
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                thread.Join();
            }
            catch (Exception) { }
        }
        public static void SetClipboardData(object data, string format)
        {
            try
            {
                // Uses the same STA-thread pattern for data in a named clipboard format.
                var thread = new Thread(() =>
                {
                    try
                    {
                        Clipboard.SetData(format, data);
                    }
                    catch (Exception) { }
                });
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                thread.Join();
            }
            catch (Exception) { }
        }

        public static void OpenFolderSelectFiles(string pathFile)
        {
            var info = new ProcessStartInfo("Explorer.exe");
            // Explorer's /select switch opens the containing folder with the item highlighted.
            // Double quotes are stripped from the path so it stays inside the single pair of
            // quotes around it, and a null path becomes empty.
            info.Arguments = " /select,\"" + (pathFile ?? string.Empty).Replace("\"", "") + "\"";
            Process.Start(info);
        }
        public static void ClearImageCache()
        {
            // Forgets every cached original and brightened image, so the next AdjustImageByTheme
            // call treats each control's current Image as its original again.
            ImageCache.Clear();
        }
        public static void AdjustImageByTheme(Button ctrl, bool DarkTheme, float brightness, bool variant = false)
        {
            if (ctrl == null) return;
            // The first time a key is seen, the current Image is stored as the original and a
            // brightened copy is made. After that, a dark theme shows the _BRIGHT copy and a light
            // theme the original. Later brightness arguments are ignored for a cached key. variant
            // gives a Button a second slot under its name + "_2".
            var key = ctrl.Name;
            if (variant) key += "_2";
            // Only the plain key is checked, so the _BRIGHT entry is used on the basis that both
            // entries are always added together.
            if (!ImageCache.ContainsKey(key))
            {
                ImageCache.Add(key, ctrl.Image);
                ctrl.Image = AdjustBrightness(ctrl.Image, brightness);
                ImageCache.Add(key + "_BRIGHT", ctrl.Image);
            }
            if (DarkTheme)
            {
                ctrl.Image = ImageCache[key + "_BRIGHT"];
            }
            else
            {
                ctrl.Image = ImageCache[key];
            }
        }
        public static void AdjustImageByTheme(this ToolStripButton ctrl, bool DarkTheme, float brightness)
        {
            if (ctrl == null) return;
            // Uses the same two-entry cache as the Button overload, keyed by the item's Name with
            // no variant suffix.
            if (!ImageCache.ContainsKey(ctrl.Name))
            {
                ImageCache.Add(ctrl.Name, ctrl.Image);
                ctrl.Image = AdjustBrightness(ctrl.Image, brightness);
                ImageCache.Add(ctrl.Name + "_BRIGHT", ctrl.Image);
            }
            if (DarkTheme)
            {
                ctrl.Image = ImageCache[ctrl.Name + "_BRIGHT"];
            }
            else
            {
                ctrl.Image = ImageCache[ctrl.Name];
            }
        }
        public static void AdjustImageByTheme(this ToolStripDropDownButton ctrl, bool DarkTheme, float brightness)
        {
            if (ctrl == null) return;
            // Drop-down buttons share cache entries with any other item that has the same Name.
            if (!ImageCache.ContainsKey(ctrl.Name))
            {
                ImageCache.Add(ctrl.Name, ctrl.Image);
                ctrl.Image = AdjustBrightness(ctrl.Image, brightness);
                ImageCache.Add(ctrl.Name + "_BRIGHT", ctrl.Image);
            }
            if (DarkTheme)
            {
                ctrl.Image = ImageCache[ctrl.Name + "_BRIGHT"];
            }
            else
            {
                ctrl.Image = ImageCache[ctrl.Name];
            }
        }


        public static Bitmap AdjustBrightness(Image image, float brightness)
        {
            // The matrix scales R, G and B by brightness and leaves alpha alone: at 1.5 a channel
            // of 100 becomes 150, and results above 255 are clipped. Values below 1 darken the
            // image.
            float adjustedBrightness = brightness;
            // matrix
            ColorMatrix cm = new ColorMatrix(new float[][]
             {
                new float[] {adjustedBrightness, 0, 0, 0, 0},
                new float[] {0, adjustedBrightness, 0, 0, 0},
                new float[] {0, 0, adjustedBrightness, 0, 0},
                new float[] {0, 0, 0, 1, 0},
                new float[] {0, 0, 0, 0, 1}
             });
            //create some image attributes
            ImageAttributes attributes = new ImageAttributes();

            //set the color matrix attribute
            attributes.SetColorMatrix(cm);
            // The three destination points are the upper-left, upper-right and lower-left corners
            // of the target, here the full image at its own size, so only the colors change.
            Point[] points ={
              new Point(0, 0),
               new Point(image.Width, 0),
               new Point(0, image.Height),
            };

            Rectangle rect = new Rectangle(0, 0, image.Width,
            image.Height);

            //draw the original image on the new image
            //using the image attributes
            Bitmap resultBitmap = new Bitmap(image.Width, image.Height);
            using (Graphics gr = Graphics.FromImage(resultBitmap))
            {
                gr.DrawImage(image, points, rect, GraphicsUnit.Pixel, attributes);
            }
            return resultBitmap;
        }
        public static Bitmap AdjustImageSize(Image image, float dpiScale)
        {
            // Scales by dpiScale with truncation: 16 pixels at 1.25 gives 20, and at 2.0 gives 32.
            // Scales of 2 and above use nearest neighbor, which keeps hard pixel edges; lower
            // scales use high-quality bicubic.
            bool hiQuality = dpiScale < 2.0f;
            Size size = new Size((int)(image.Size.Width * dpiScale), (int)(image.Size.Height * dpiScale));
            return AdjustImageSize(image, size.Width, size.Height, hiQuality);
        }
        public static Bitmap AdjustImageSize(Image image, int size)
        {
            // Square target, drawn with bicubic interpolation.
            return AdjustImageSize(image, size, size, true);
        }
        public static Bitmap AdjustImageSize(Image image, int width, int height, bool hiQuality)
        {
            Size size = new Size(width, height);
            // The source is stretched over the whole new bitmap, so the output's aspect ratio
            // follows width and height rather than the source.
            Bitmap resultBitmap = new Bitmap(size.Width, size.Height);
            using (Graphics g = Graphics.FromImage(resultBitmap))
            {
                var hiQ = InterpolationMode.HighQualityBicubic;
                if (!hiQuality)
                    hiQ = InterpolationMode.NearestNeighbor;
                g.InterpolationMode = hiQ;
                g.DrawImage(image, new Rectangle(new Point(), size));
            }
            return resultBitmap;
        }
        public static Image ApplyOverlay(Image baseImage, Image overlay, bool resize)
        {
            //create a new empty bitmap to hold the combined image
            Bitmap resultBitmap = new Bitmap(baseImage.Width, baseImage.Height);
            //make a graphics object from the empty bitmap
            using (Graphics g = Graphics.FromImage(resultBitmap))
            {
                // With resize, the overlay goes into the bottom-right quarter: on a 32x32 base it
                // lands at (16,16) at 16x16. Otherwise it is stretched over the whole base. The
                // result always has the base image's size.
                g.DrawImage(baseImage, 0, 0, baseImage.Width, baseImage.Height);
                if (resize)
                    g.DrawImage(overlay, baseImage.Width / 2, baseImage.Height / 2, baseImage.Width / 2, baseImage.Height / 2);
                else
                    g.DrawImage(overlay, 0, 0, baseImage.Width, baseImage.Height);
            }
            return resultBitmap;
        }
        public static Bitmap MakeTransparent(this Bitmap image, Color color, int tolerance)
        {
            // Works on a copy. Every pixel whose R, G and B each lie within tolerance of color is
            // set to exactly color, and then Bitmap.MakeTransparent clears that one color. With
            // white and tolerance 10, a pixel (250,250,250) becomes transparent but (240,240,240)
            // does not.
            var resultBitmap = new Bitmap(image);
            resultBitmap.ForEachPixel((i, j, pixelColor) =>
            {
                if (pixelColor.IsCloseTo(color, tolerance))
                    resultBitmap.SetPixel(i, j, color);
            });
            resultBitmap.MakeTransparent(color);
            return resultBitmap;
        }
        public static void ForEachPixel(this Bitmap image, Action<int, int, Color> onPixel)
        {
            // Visits every pixel from the bottom-right corner back to (0,0), one column at a time,
            // reading each pixel with GetPixel.
            var (width, height) = (image.Size.Width - 1, image.Size.Height - 1);
            for (var i = width; i >= 0; i--)
            {
                for (var j = height; j >= 0; j--)
                {
                    onPixel(i, j, image.GetPixel(i, j));
                }
            }
        }
        public static bool IsCloseTo(this Color color, Color anotherColor, int tolerance)
        {
            // Alpha is not compared, and the test is strict, so tolerance 0 never matches and
            // tolerance 1 matches only identical RGB.
            return (Math.Abs(color.R - anotherColor.R) < tolerance) &&
                   (Math.Abs(color.G - anotherColor.G) < tolerance) &&
                   (Math.Abs(color.B - anotherColor.B) < tolerance);
        }

        public static void ThemeControlFix(Control parent)
        {
            // Walks the control tree and gives TextBox and TextBoxWithButton controls the ARGB
            // value of the Window system color, a fixed color rather than the system color
            // reference. Children of those text controls are not visited.
            var back = SystemColors.Window.ToArgb();
            foreach (Control ctl in parent.Controls)
            {
                if (ctl is TextBoxWithButton)
                {
                    ctl.BackColor = Color.FromArgb(back);
                }
                else if (ctl is TextBox)
                {
                    ctl.BackColor = Color.FromArgb(back);
                }
                else if (ctl.HasChildren) ThemeControlFix(ctl);
            }
        }

        public static void ThemeListViewFix(Control parent)
        {
            // On a Form, the direct ListViews are always unthemed, but the full pass (which also
            // sets ListView backgrounds to SystemColors.Control) runs only when the form's
            // background counts as dark. Child containers recurse as non-Form parents, so for them
            // the full pass always runs.
            if (parent is Form)
            {
                foreach (Control ctl in parent.Controls)
                {
                    if (ctl is ListView)
                    {
                        SetWindowTheme(ctl.Handle, "", "");
                    }
                }
                if (!IsThemeBackColorDark(parent)) return;
            }

            foreach (Control ctl in parent.Controls)
            {
                if (ctl is ListView)
                {
                    SetWindowTheme(ctl.Handle, "", "");
                    ctl.BackColor = SystemColors.Control;
                }
                else if (ctl.HasChildren) ThemeListViewFix(ctl);
            }
        }
        public static bool IsThemeBackColorDark(Control ctrl)
        {
            var clr = ctrl.BackColor;
            // A weighted sum of R, G and B whose weights add up to 1, so the result stays in
            // 0..255: white gives 255 (light) and (30,30,30) gives 30 (dark). The cut at 128
            // splits that range in half.
            double luminance = (0.299 * clr.R) + (0.587 * clr.G) + (0.114 * clr.B);
            return luminance < 128;
        }

        /// <summary>
        /// Paints checked CheckOnClick toolbar buttons with a solid CheckedBackColor and leaves all
        /// other buttons to the professional renderer. The ToolStrip border is never drawn because
        /// its override is empty.
        /// </summary>
        public class ToolStripRendererEx : ToolStripProfessionalRenderer
        {
            public Color CheckedBackColor = SystemColors.Highlight;
            public ToolStripRendererEx(Color checkedBackColor)
            {
                CheckedBackColor = checkedBackColor;
            }

            protected override void OnRenderButtonBackground(ToolStripItemRenderEventArgs e)
            {
                var button = e.Item as ToolStripButton;
                if (button != null
                    && button.CheckOnClick
                    && button.Checked)
                {
                    var rect = button.ContentRectangle;
                    // The fill extends 8 pixels above and below the content area to cover the full
                    // button height.
                    rect.Inflate(0, 8);
                    using (Brush b = new SolidBrush(CheckedBackColor))
                    {
                        e.Graphics.FillRectangle(b, rect);
                    }
                }
                else
                    base.OnRenderButtonBackground(e);
            }

            protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
            {
            }
        }
        /// <summary>
        /// Selected buttons, drop-down buttons and menu items get a Highlight fill with an
        /// ActiveBorder outline, and unselected ones fall back to the base renderer.
        /// </summary>
        public class ToolStripRendererEx2 : ToolStripProfessionalRenderer
        {
            private readonly Color _borderPenColor = SystemColors.ActiveBorder;
            private readonly Color _fillBrushColor = SystemColors.Highlight;

            protected override void OnRenderButtonBackground(ToolStripItemRenderEventArgs e)
            {
                if (!e.Item.Selected)
                {
                    base.OnRenderButtonBackground(e);
                    return;
                }

                // Width and height are reduced by 1 because DrawRectangle reaches one pixel past
                // them, which keeps the outline inside the item.
                var bounds = new Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1);
                using (Pen borderPen = new Pen(_borderPenColor))
                {
                    using (Brush fillBrush = new SolidBrush(_fillBrushColor))
                    {
                        e.Graphics.FillRectangle(fillBrush, bounds);
                        e.Graphics.DrawRectangle(borderPen, bounds);
                    }
                }
            }

            protected override void OnRenderDropDownButtonBackground(ToolStripItemRenderEventArgs e)
            {
                if (!e.Item.Selected)
                {
                    base.OnRenderDropDownButtonBackground(e);
                    return;
                }

                var bounds = new Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1);
                using (Pen borderPen = new Pen(_borderPenColor))
                {
                    using (Brush fillBrush = new SolidBrush(_fillBrushColor))
                    {
                        e.Graphics.FillRectangle(fillBrush, bounds);
                        e.Graphics.DrawRectangle(borderPen, bounds);
                    }
                }
            }

            protected override void OnRenderMenuItemBackground(ToolStripItemRenderEventArgs e)
            {
                if (!e.Item.Selected)
                {
                    base.OnRenderMenuItemBackground(e);
                    return;
                }

                var bounds = new Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1);
                using (Pen borderPen = new Pen(_borderPenColor))
                {
                    using (Brush fillBrush = new SolidBrush(_fillBrushColor))
                    {
                        e.Graphics.FillRectangle(fillBrush, bounds);
                        e.Graphics.DrawRectangle(borderPen, bounds);
                    }
                }
            }


        }

        /// <summary>
        /// OlvIndentedLinesRenderer
        /// </summary>
        public class MyIndentedLinesRenderer : BaseRenderer
        {
            private int _indentSize = 0;
            private int _indentHalf = 0;
            public MyIndentedLinesRenderer(int indentSize)
            {
                _indentSize = indentSize;
                // Places each line in the middle of its indent step, plus 2 pixels: an indentSize
                // of 16 gives 10.
                _indentHalf = indentSize / 2 + 2;
            }
            public override bool RenderSubItem(DrawListViewSubItemEventArgs e, Graphics g, Rectangle cellBounds, object model)
            {
                // Lines are drawn over the normal cell content, one gray vertical line per full
                // indent step in the left padding. Padding X 32 with indent 16 gives two lines, at
                // cell X + 10 and X + 26, running from the cell top to 2 pixels above its bottom.
                // y2 holds the same x, which makes the line vertical.
                bool ret = base.RenderSubItem(e, g, cellBounds, model);
                var item = e.SubItem as OLVListSubItem;
                var pad = item.CellPadding?.X;
                // Only cells whose CellPadding has a positive X get lines, and a null padding
                // gives none.
                if (pad.HasValue && pad.Value > 0)
                {
                    int numSegments = pad.Value / (_indentSize);
                    for (int i = 0; i < numSegments; i++)
                        using (var pen = new Pen(Brushes.Gray))
                        {
                            int x = cellBounds.X + _indentHalf + (i * _indentSize);
                            int y1 = cellBounds.Y;
                            int y2 = x;
                            int y3 = cellBounds.Y + cellBounds.Height - 2;

                            g.DrawLine(pen, x, y1, y2, y3);
                        }
                }
                return ret;
            }
        }

        /// <summary>
        /// OlvMyDarkModeTextListColor
        /// </summary>
        public class MyCustomRenderer : BaseRenderer
        {
            /// <summary>
            /// The callback picks a brush from the row object and the cell text, and a null brush
            /// means default drawing.
            /// </summary>
            public delegate Brush ColorByModelAndText(object row, string txt);
            private ColorByModelAndText _callback = null;

            public MyCustomRenderer(ColorByModelAndText callback)
            {
                _callback = callback;
            }
            public override bool RenderSubItem(DrawListViewSubItemEventArgs e, Graphics g,
            Rectangle cellBounds, object model)
            {
                var brush = _callback?.Invoke(model, e.SubItem?.Text);
                if (brush != null)
                {
                    // With a brush, the text is drawn here on one line, vertically centered, left
                    // aligned, and ended with an ellipsis when too long, and false is returned.
                    // Without one, the base renderer draws the cell.
                    var format = new StringFormat(StringFormatFlags.NoWrap);

                    format.LineAlignment = StringAlignment.Center;
                    format.Trimming = StringTrimming.EllipsisCharacter;
                    format.Alignment = StringAlignment.Near;

                    g.DrawString(e.SubItem.Text, e.SubItem.Font, brush, cellBounds, format);
                    return false;
                }

                else
                {
                    return base.RenderSubItem(e, g, cellBounds, model);
                }
            }
        }

        /// <summary>
        /// OlvMySubitemRenderer
        /// </summary>
        public class MySubitemRenderer : BaseRenderer
        {
            public delegate bool SubItemConfigureDelegate(SubItemConfigureEventArg e);
            public class SubItemConfigureEventArg
            {
                public object model;
                public int offset;
            }
            private SubItemConfigureDelegate _callback = null;
            private SubItemConfigureEventArg _arg = null;
            public MySubitemRenderer(SubItemConfigureDelegate callback)
            {
                _callback = callback;
            }
            public override void ConfigureSubItem(DrawListViewSubItemEventArgs e, Rectangle cellBounds, object model)
            {
                // ConfigureSubItem and ApplyCellPadding share _arg. ConfigureSubItem resets it for
                // each cell, lets the callback fill in offset, and keeps the result only when the
                // callback returns true. ApplyCellPadding then moves the rectangle 20 pixels right
                // per offset step, so offset 2 gives 40. The renderer therefore depends on
                // ConfigureSubItem running before ApplyCellPadding for the same cell.
                _arg = null;
                var arg = new SubItemConfigureEventArg()
                {
                    model = model,
                    offset = 0,
                };
                if (_callback(arg))
                {
                    _arg = arg;
                }

                base.ConfigureSubItem(e, cellBounds, model);
            }

            public override Rectangle ApplyCellPadding(Rectangle r)
            {
                if (_arg != null && _arg.offset > 0)
                {
                    r.Offset(new Point(20 * _arg.offset, 0));
                }

                return base.ApplyCellPadding(r);
            }
        }

        /// <summary>
        /// OlvMyRedBaseRender
        /// </summary>
        public class MyRedBaseRender : BaseRenderer
        {
            private readonly Func<string, bool> _writeTextInRed = null;

            public MyRedBaseRender(Func<string, bool> writeTextInRed)
            {
                _writeTextInRed = writeTextInRed;
            }

            public override void DrawText(Graphics g, Rectangle r, string txt)
            {
                // The predicate sees only the cell text. When it returns true, the text is drawn
                // in red on one line, vertically centered and untrimmed, in a rectangle widened 2
                // pixels on each side; otherwise the base drawing is used.
                var mustDrawInRed = (_writeTextInRed != null && _writeTextInRed.Invoke(txt));
                if (!mustDrawInRed)
                {
                    base.DrawText(g, r, txt);
                    return;
                }

                var brush = mustDrawInRed ? Brushes.Red : Brushes.Black;
                var format = new StringFormat(StringFormatFlags.NoWrap);

                format.LineAlignment = StringAlignment.Center;
                format.Trimming = StringTrimming.None;
                format.Alignment = StringAlignment.Near;

                r.Inflate(2, 0);
                g.DrawString(txt, this.Font, brush, r, format);
            }
        }

        /// <summary>
        /// OlvMyDisabledBaseRender
        /// </summary>
        public class MyDisabledBaseRender : BaseRenderer
        {
            private readonly Func<string, bool> _writeTextDisabled = null;

            public MyDisabledBaseRender(Func<string, bool> writeTextDisabled)
            {
                _writeTextDisabled = writeTextDisabled;
            }

            public override void DrawText(Graphics g, Rectangle r, string txt)
            {
                // Same scheme as MyRedBaseRender, but with gray text.
                var mustDrawInGray = (_writeTextDisabled != null && _writeTextDisabled.Invoke(txt));
                if (!mustDrawInGray)
                {
                    base.DrawText(g, r, txt);
                    return;
                }

                var brush = mustDrawInGray ? Brushes.Gray : Brushes.Black;
                var format = new StringFormat(StringFormatFlags.NoWrap);

                format.LineAlignment = StringAlignment.Center;
                format.Trimming = StringTrimming.None;
                format.Alignment = StringAlignment.Near;

                r.Inflate(2, 0);
                g.DrawString(txt, this.Font, brush, r, format);
            }
        }

        /// <summary>
        /// OlvMyOLVRearrangingDropSink
        /// </summary>
        public class MyOLVRearrangingDropSink : RearrangingDropSink
        {
            public MyOLVRearrangingDropSink() : base(false)
            {

            }
            /// <summary>
            /// A 3 pixel OrangeRed pen held for the sink's lifetime and reused by every feedback
            /// draw.
            /// </summary>
            readonly Pen myPen = new Pen(Color.OrangeRed, 3);
            public override void DrawFeedback(Graphics g, Rectangle bounds)
            {
                try
                {
                    // With no target item, a BelowItem location and more than one row, the last
                    // row becomes the target so the line goes under it; with no target at all,
                    // nothing is drawn. Only AboveItem and BelowItem draw, as a line along the
                    // item's top or bottom edge, and painting errors are swallowed.
                    ListViewItem item = DropTargetItem;
                    if (item == null && DropTargetLocation == DropTargetLocation.BelowItem && ListView.Items.Count > 1)
                        item = ListView.Items[ListView.Items.Count - 1];
                    if (item == null)
                        return;

                    Rectangle itemBounds = item.Bounds;

                    switch (DropTargetLocation)
                    {
                        case DropTargetLocation.Background:
                            break;
                        case DropTargetLocation.Item:
                            break;
                        case DropTargetLocation.AboveItem:
                            g.DrawLine(myPen, itemBounds.Left, itemBounds.Top, itemBounds.Right, itemBounds.Top);
                            break;
                        case DropTargetLocation.BelowItem:
                            g.DrawLine(myPen, itemBounds.Left, itemBounds.Bottom, itemBounds.Right, itemBounds.Bottom);
                            break;
                    }


                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Wrapper kept in combo Items: ToString returns Label, which is the text a ComboBox shows,
        /// while Value carries the data. Lookups in this class match the exact generic type, so
        /// ComboItem&lt;Enum&gt; and a ComboItem of a concrete enum type never match each other.
        /// </summary>
        public class ComboItem<T>
        {
            public ComboItem(string label, T value)
            {
                this.Label = label;
                this.Value = value;
            }

            public string Label { get; set; }
            public T Value { get; set; }

            public override string ToString()
            {
                return Label;
            }
        }
        /// <summary>
        /// Non-generic form with an object value. SelectComboValue(ComboBox, object) tests for it,
        /// while the add and fill helpers here create the generic form.
        /// </summary>
        public class ComboItem
        {
            public ComboItem(string label, object value)
            {
                this.Label = label;
                this.Value = value;
            }

            public string Label { get; set; }
            public object Value { get; set; }

            public override string ToString()
            {
                return Label;
            }
        }
    }
}
