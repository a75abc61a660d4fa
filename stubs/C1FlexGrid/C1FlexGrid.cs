// Stand-in for the commercial C1.Win.C1FlexGrid grid (not served): a WinForms grid with a fixed
// header row, a tree column (node rows with levels, +/- to collapse), cell data and images, row
// selection, in-place text editing, a new-row template, sorting and hit tests; the members that
// 010 (ucVars, ucFunctions) and 002 (FormCodeLoop) call.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1FlexGrid.Util.BaseControls;

namespace C1.Win.C1FlexGrid
{
    public class C1FlexGrid : ScrollableControl, ISupportInitialize
    {
        private const int Indent = 16;
        private readonly List<Row> visibleRows = new List<Row>();
        private bool layoutDirty = true;
        private bool redraw = true;
        private int cursorRow = -1, cursorCol = -1, anchorRow = -1, anchorCol = -1;
        private int mouseRow = -1, mouseCol = -1;
        private TextBox editor;
        private int editRow, editCol;
        private BorderStyleEnum borderStyle = BorderStyleEnum.FixedSingle;

        public C1FlexGrid()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Rows = new RowCollection(this);
            Cols = new ColumnCollection(this);
            Styles = new CellStyleCollection();
            Tree = new GridTree(this);
            BackColor = SystemColors.Window;
            AutoScroll = true;
            // The stub starts with only the fixed header row, whereas the real grid starts with 50
            // rows and 10 columns.
            Rows.Count = 1;
        }

        public RowCollection Rows { get; }
        public ColumnCollection Cols { get; }
        public CellStyleCollection Styles { get; }
        public GridTree Tree { get; }

        public BorderStyleEnum BorderStyle { get => borderStyle; set { borderStyle = value; Invalidate(); } }
        /// <summary>
        /// Visual style, focus rectangle, dragging, sorting, merging, auto-resize, clipboard,
        /// auto-search, draw mode and text-rendering settings are only stored in this stub and
        /// change nothing. The real grid acts on them, for example by raising OwnerDrawCell in
        /// owner-draw mode or copying and pasting when AutoClipboard is set.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }
        public FocusRectEnum FocusRect { get; set; }
        public AllowDraggingEnum AllowDragging { get; set; }
        public AllowSortingEnum AllowSorting { get; set; }
        public AllowMergingEnum AllowMerging { get; set; }
        public bool AllowEditing { get; set; } = true;
        public bool AllowAddNew { get; set; }
        public bool AllowDelete { get; set; }
        public bool AutoResize { get; set; }
        public bool AutoClipboard { get; set; }
        public AutoSearchEnum AutoSearch { get; set; }
        public SelectionModeEnum SelectionMode { get; set; }
        public DrawModeEnum DrawMode { get; set; }
        public bool ExtendLastCol { get; set; }
        public bool UseCompatibleTextRendering { get; set; }

        public bool Redraw
        {
            get => redraw;
            set { redraw = value; if (value) LayoutChanged(); }
        }

        public void BeginUpdate() { Redraw = false; }
        public void EndUpdate() { Redraw = true; }
        public void BeginInit() { }
        public void EndInit() { LayoutChanged(); }
        public void ResetVisualStyle() { Invalidate(); }

        /// <summary>
        /// The designer's column layout: "count,fixed,…,default width,Columns:i{Width:w;…}\t…".
        /// </summary>
        public string ColumnInfo
        {
            // The getter gives only the column count, the fixed count and the default width, with
            // nothing after "Columns:". Widths, captions and flags read by the setter are
            // therefore never written back, unlike the real grid's ColumnInfo, which lists each
            // column's settings.
            get => Cols.Count + "," + Cols.Fixed + ",0,0,0," + Cols.DefaultSize + ",Columns:";
            set
            {
                if (string.IsNullOrEmpty(value)) return;
                int colon = value.IndexOf("Columns:", StringComparison.Ordinal);
                string[] head = (colon >= 0 ? value.Substring(0, colon) : value).Split(',');
                if (head.Length > 0 && int.TryParse(head[0], out int n)) Cols.Count = n;
                if (head.Length > 1 && int.TryParse(head[1], out int f)) Cols.Fixed = f;
                if (head.Length > 5 && int.TryParse(head[5], out int w)) Cols.DefaultSize = w;
                if (colon < 0) return;
                foreach (string part in value.Substring(colon + 8).Split(new[] { '\t' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    int brace = part.IndexOf('{');
                    if (brace < 0 || !int.TryParse(part.Substring(0, brace), out int ci) || ci >= Cols.Count) continue;
                    foreach (string kv in part.Substring(brace + 1).TrimEnd('}').Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        string[] p = kv.Split(':');
                        if (p.Length != 2) continue;
                        if (p[0] == "Width" && int.TryParse(p[1], out int cw)) Cols[ci].Width = cw;
                        else if (p[0] == "AllowSorting") Cols[ci].AllowSorting = p[1] == "True";
                        else if (p[0] == "AllowDragging") Cols[ci].AllowDragging = p[1] == "True";
                        else if (p[0] == "AllowEditing") Cols[ci].AllowEditing = p[1] == "True";
                        else if (p[0] == "Caption") Cols[ci].Caption = p[1];
                    }
                }
            }
        }

        // ---- data ----

        public object GetData(int row, int col) => Rows[row][col];
        public void SetData(int row, int col, object value) { Rows[row][col] = value; }
        public void SetCellImage(int row, int col, Image image) { Rows[row].images[col] = image; Invalidate(); }
        public Image GetCellImage(int row, int col) { Rows[row].images.TryGetValue(col, out var i); return i; }

        /// <summary>Adds a row at the end; the text's tab-separated parts fill the cells from column 0.</summary>
        public Row AddItem(string item) => AddItem(item, AllowAddNew && Rows.Count > Rows.Fixed ? Rows.Count - 1 : Rows.Count);

        public Row AddItem(string item, int index)
        {
            Row r = Rows.Insert(index);
            string[] parts = (item ?? "").Split('\t');
            for (int c = 0; c < parts.Length; c++) r[c] = parts[c];
            return r;
        }

        public void RemoveItem(int index) { Rows.Remove(index); }

        /// <summary>
        /// Rows that are shorter than the font height plus 4 pixels are raised to that height. No
        /// row is ever shrunk and cell contents are never measured, whereas the real grid sizes
        /// each row to fit what its cells hold.
        /// </summary>
        public void AutoSizeRows()
        {
            int h = Math.Max(Rows.DefaultSize, Font.Height + 4);
            foreach (Row r in Rows) if (r.Height < h) r.Height = h;
            LayoutChanged();
        }

        /// <summary>
        /// Sorts the rows by the text of a column. Node rows move with their descendants and are
        /// sorted among their siblings.
        /// </summary>
        public void Sort(SortFlags flags, int col)
        {
            if (Rows.Count <= Rows.Fixed) return;
            var all = Rows.ToList();
            var result = all.Take(Rows.Fixed).ToList();
            result.AddRange(SortBlock(all.Skip(Rows.Fixed).ToList(), flags, col));
            Rows.Reorder(result);
            foreach (Column c in Cols) c.Sort = SortFlags.None;
            if (col >= 0 && col < Cols.Count) Cols[col].Sort = flags;
        }

        private static List<Row> SortBlock(List<Row> rows, SortFlags flags, int col)
        {
            if (rows.Count == 0) return rows;
            int level = rows.Where(r => r.IsNode).Select(r => r.level).DefaultIfEmpty(0).Min();
            var blocks = new List<List<Row>>();
            foreach (Row r in rows)
            {
                if (blocks.Count == 0 || (r.IsNode ? r.level <= level : !blocks[blocks.Count - 1][0].IsNode))
                    blocks.Add(new List<Row>());
                blocks[blocks.Count - 1].Add(r);
            }
            IEnumerable<List<Row>> ordered = (flags & SortFlags.Descending) != 0
                ? blocks.OrderByDescending(b => Convert.ToString(b[0][col]), StringComparer.CurrentCultureIgnoreCase)
                : blocks.OrderBy(b => Convert.ToString(b[0][col]), StringComparer.CurrentCultureIgnoreCase);
            var result = new List<Row>();
            foreach (var b in ordered)
            {
                result.Add(b[0]);
                result.AddRange(SortBlock(b.Skip(1).ToList(), flags, col));
            }
            return result;
        }

        internal void RemoveColumnData(int col)
        {
            foreach (Row r in Rows) { if (col < r.cells.Count) r.cells.RemoveAt(col); r.images.Remove(col); }
        }

        // ---- selection ----

        public int Row { get => cursorRow; set => Select(value, Math.Max(cursorCol, 0)); }
        public int Col { get => cursorCol; set => Select(cursorRow, value); }

        public CellRange Selection => new CellRange(anchorRow, anchorCol, cursorRow, cursorCol);

        public void Select(int row, int col)
        {
            Select(row, col, false, false);
        }

        private void Select(int row, int col, bool extend, bool toggle)
        {
            cursorRow = row; cursorCol = col;
            if (!extend) { anchorRow = row; anchorCol = col; }
            if (toggle && SelectionMode == SelectionModeEnum.ListBox)
            {
                if (row >= Rows.Fixed && row < Rows.Count) Rows[row].Selected = !Rows[row].Selected;
            }
            else
            {
                Rows.ClearSelection();
                int top = Math.Max(Math.Min(anchorRow, row), Rows.Fixed), bottom = Math.Min(Math.Max(anchorRow, row), Rows.Count - 1);
                for (int i = top; i <= bottom; i++) Rows[i].Selected = true;
            }
            if (row >= 0 && row < Rows.Count) ShowRow(row);
            Invalidate();
        }

        // ---- events ----

        public event RowColEventHandler BeforeCollapse;
        public event RowColEventHandler AfterCollapse;
        public event RowColEventHandler AfterEdit;
        public event RowColEventHandler AfterAddRow;
        public event RowColEventHandler AfterDeleteRow;
        public event RowColEventHandler MouseEnterCell;
        public event RowColEventHandler MouseLeaveCell;
        public event BeforeMouseDownEventHandler BeforeMouseDown;

        internal void RaiseBeforeCollapse(RowColEventArgs e) => BeforeCollapse?.Invoke(this, e);
        internal void RaiseAfterCollapse(RowColEventArgs e) => AfterCollapse?.Invoke(this, e);

        // ---- layout ----

        internal void LayoutChanged()
        {
            layoutDirty = true;
            if (redraw) Invalidate();
        }

        private void UpdateLayout()
        {
            if (!layoutDirty) return;
            layoutDirty = false;
            visibleRows.Clear();
            var ancestors = new List<Row>();
            for (int i = Rows.Fixed; i < Rows.Count; i++)
            {
                Row r = Rows[i];
                if (r.IsNode) while (ancestors.Count > 0 && ancestors[ancestors.Count - 1].level >= r.level) ancestors.RemoveAt(ancestors.Count - 1);
                bool hidden = ancestors.Any(a => a.collapsed);
                if (r.IsNode) ancestors.Add(r);
                if (!hidden && r.Visible) visibleRows.Add(r);
            }
            int width = ColumnWidths().Sum();
            int height = HeaderHeight + visibleRows.Sum(r => r.HeightDisplay);
            AutoScrollMinSize = new Size(width, height);
        }

        private int HeaderHeight
        {
            get { int h = 0; for (int i = 0; i < Math.Min(Rows.Fixed, Rows.Count); i++) if (Rows[i].Visible) h += Rows[i].HeightDisplay; return h; }
        }

        private int[] ColumnWidths()
        {
            int[] w = Cols.Select(c => c.WidthDisplay).ToArray();
            if (ExtendLastCol)
            {
                int last = Array.FindLastIndex(w, x => x > 0);
                int rest = ClientSize.Width - w.Sum();
                if (last >= 0 && rest > 0) w[last] += rest;
            }
            return w;
        }

        /// <summary>Screen rectangle of a cell in client coordinates, or empty when not shown.</summary>
        private Rectangle CellBounds(int row, int col)
        {
            UpdateLayout();
            int[] w = ColumnWidths();
            int x = AutoScrollPosition.X;
            for (int c = 0; c < col; c++) x += w[c];
            int y;
            if (row < Rows.Fixed)
            {
                y = 0;
                for (int i = 0; i < row; i++) y += Rows[i].HeightDisplay;
            }
            else
            {
                int vi = visibleRows.IndexOf(Rows[row]);
                if (vi < 0) return Rectangle.Empty;
                y = HeaderHeight + AutoScrollPosition.Y;
                for (int i = 0; i < vi; i++) y += visibleRows[i].HeightDisplay;
            }
            return new Rectangle(x, y, w[col], Rows[row].HeightDisplay);
        }

        internal void ShowRow(int row)
        {
            if (row < Rows.Fixed) return;
            Rectangle b = CellBounds(row, 0);
            if (b.IsEmpty) return;
            int y = -AutoScrollPosition.Y;
            if (b.Top < HeaderHeight) y -= HeaderHeight - b.Top;
            else if (b.Bottom > ClientSize.Height) y += b.Bottom - ClientSize.Height;
            else return;
            AutoScrollPosition = new Point(-AutoScrollPosition.X, Math.Max(0, y));
            Invalidate();
        }

        // ---- hit test and mouse ----

        public HitTestInfo HitTest(int x, int y)
        {
            UpdateLayout();
            int[] w = ColumnWidths();
            int col = -1, cx = AutoScrollPosition.X;
            for (int c = 0; c < w.Length; c++) { if (w[c] > 0 && x >= cx && x < cx + w[c]) { col = c; break; } cx += w[c]; }
            int row = -1;
            HitTestTypeEnum type = HitTestTypeEnum.None;
            if (y < HeaderHeight)
            {
                int ry = 0;
                for (int i = 0; i < Math.Min(Rows.Fixed, Rows.Count); i++) { if (y >= ry && y < ry + Rows[i].HeightDisplay) { row = i; break; } ry += Rows[i].HeightDisplay; }
                if (row >= 0 && col >= 0) type = HitTestTypeEnum.ColumnHeader;
            }
            else
            {
                int ry = HeaderHeight + AutoScrollPosition.Y;
                foreach (Row r in visibleRows) { if (y >= ry && y < ry + r.HeightDisplay) { row = r.Index; break; } ry += r.HeightDisplay; }
                if (row >= 0 && col >= 0) type = col < Cols.Fixed ? HitTestTypeEnum.RowHeader : HitTestTypeEnum.Cell;
                else type = HitTestTypeEnum.EmptyArea;
            }
            if (type == HitTestTypeEnum.None || type == HitTestTypeEnum.EmptyArea) { row = row >= 0 && col >= 0 ? row : -1; }
            return new HitTestInfo(type, row, col, new Point(x, y));
        }

        /// <summary>Row under the mouse: 0 on the header, -1 outside the rows.</summary>
        public int MouseRow => mouseRow;
        public int MouseCol => mouseCol;

        protected override void OnMouseMove(MouseEventArgs e)
        {
            var h = HitTest(e.X, e.Y);
            int r = h.Type == HitTestTypeEnum.None || h.Type == HitTestTypeEnum.EmptyArea ? -1 : h.Row;
            int c = r < 0 ? -1 : h.Column;
            if (r != mouseRow || c != mouseCol)
            {
                if (mouseRow >= 0) MouseLeaveCell?.Invoke(this, new RowColEventArgs(mouseRow, mouseCol));
                mouseRow = r; mouseCol = c;
                if (r >= 0) MouseEnterCell?.Invoke(this, new RowColEventArgs(r, c));
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            if (mouseRow >= 0) MouseLeaveCell?.Invoke(this, new RowColEventArgs(mouseRow, mouseCol));
            mouseRow = mouseCol = -1;
            base.OnMouseLeave(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            var before = new BeforeMouseDownEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta);
            BeforeMouseDown?.Invoke(this, before);
            if (!before.Cancel)
            {
                Focus();
                CommitEdit();
                var h = HitTest(e.X, e.Y);
                mouseRow = h.Type == HitTestTypeEnum.None || h.Type == HitTestTypeEnum.EmptyArea ? -1 : h.Row;
                mouseCol = mouseRow < 0 ? -1 : h.Column;
                // A click on a column header neither sorts nor selects a column here, while the
                // real grid sorts the column on a header click when AllowSorting permits it.
                if ((h.Type == HitTestTypeEnum.Cell || h.Type == HitTestTypeEnum.RowHeader) && e.Button == MouseButtons.Left)
                {
                    Row r = Rows[h.Row];
                    if (h.Column == Tree.Column && r.IsNode && r.Node.Children > 0 && IsOnGlyph(r, e.X))
                        r.Node.Collapsed = !r.Node.Collapsed;
                    else
                        Select(h.Row, h.Column, (ModifierKeys & Keys.Shift) != 0, (ModifierKeys & Keys.Control) != 0);
                }
                else if (h.Type == HitTestTypeEnum.Cell && e.Button == MouseButtons.Right && !Rows[h.Row].Selected)
                    Select(h.Row, h.Column);
            }
            base.OnMouseDown(e);
        }

        private bool IsOnGlyph(Row r, int x)
        {
            Rectangle b = CellBounds(r.Index, Tree.Column);
            int gx = b.X + r.level * Indent;
            return x >= gx && x < gx + Indent;
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (mouseRow >= Rows.Fixed && mouseCol >= 0) StartEditing(mouseRow, mouseCol);
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Enter: return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            UpdateLayout();
            int vi = cursorRow >= Rows.Fixed && cursorRow < Rows.Count ? visibleRows.IndexOf(Rows[cursorRow]) : -1;
            int col = Math.Max(cursorCol, 0);
            // Only the arrow keys, F2 and Delete are handled here, while the real grid also moves
            // the cursor with Page Up, Page Down, Home and End.
            switch (e.KeyCode)
            {
                case Keys.Down:
                    if (vi + 1 < visibleRows.Count) Select(visibleRows[vi + 1].Index, col, e.Shift, false);
                    break;
                case Keys.Up:
                    if (vi > 0) Select(visibleRows[vi - 1].Index, col, e.Shift, false);
                    break;
                case Keys.Left:
                case Keys.Right:
                    if (vi >= 0 && visibleRows[vi].IsNode && visibleRows[vi].Node.Children > 0 && col == Tree.Column)
                        visibleRows[vi].Node.Collapsed = e.KeyCode == Keys.Left;
                    else if (Cols.Count > 0)
                        Select(cursorRow, Math.Max(0, Math.Min(Cols.Count - 1, col + (e.KeyCode == Keys.Left ? -1 : 1))));
                    break;
                case Keys.F2:
                    StartEditing(cursorRow, col);
                    break;
                case Keys.Delete:
                    if (AllowDelete) DeleteSelectedRows();
                    break;
            }
        }

        private void DeleteSelectedRows()
        {
            foreach (Row r in Rows.Selected.Where(r => !r.IsNew).OrderByDescending(r => r.Index).ToList())
            {
                int index = r.Index;
                Rows.Remove(index);
                AfterDeleteRow?.Invoke(this, new RowColEventArgs(index, -1));
            }
        }

        // ---- editing ----

        private void StartEditing(int row, int col)
        {
            if (!AllowEditing || row < Rows.Fixed || row >= Rows.Count || col < Cols.Fixed || col >= Cols.Count || !Cols[col].AllowEditing) return;
            Rectangle b = CellBounds(row, col);
            if (b.IsEmpty) return;
            if (editor == null)
            {
                editor = new CellEditor { BorderStyle = System.Windows.Forms.BorderStyle.None, Visible = false };
                editor.KeyDown += (s, e) =>
                {
                    if (e.KeyCode == Keys.Enter) { CommitEdit(); if (editRow + 1 < Rows.Count) Select(editRow + 1, editCol); Focus(); e.Handled = true; }
                    else if (e.KeyCode == Keys.Escape) { editor.Visible = false; Focus(); e.Handled = true; }
                };
                editor.Leave += (s, e) => CommitEdit();
                Controls.Add(editor);
            }
            editRow = row; editCol = col;
            editor.Font = Font;
            editor.Bounds = new Rectangle(b.X + 1, b.Y + 1, b.Width - 2, b.Height - 2);
            editor.Text = Convert.ToString(Rows[row][col]);
            editor.Visible = true;
            editor.Focus();
            editor.SelectAll();
        }

        /// <summary>Typing a character on the cursor's cell starts its editor with that character.</summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar)) return;
            StartEditing(cursorRow, Math.Max(cursorCol, 0));
            if (editor == null || !editor.Visible) return;
            editor.Text = e.KeyChar.ToString();
            editor.SelectionStart = editor.Text.Length;
            e.Handled = true;
        }

        /// <summary>The cell editor: Enter and Escape reach its KeyDown (end the edit) instead of the form's accept and cancel buttons.</summary>
        private class CellEditor : TextBox
        {
            protected override bool IsInputKey(Keys keyData) =>
                (keyData & Keys.KeyCode) == Keys.Enter || (keyData & Keys.KeyCode) == Keys.Escape || base.IsInputKey(keyData);
        }

        private void CommitEdit()
        {
            if (editor == null || !editor.Visible) return;
            editor.Visible = false;
            Row r = Rows[editRow];
            bool wasNew = r.IsNew;
            r[editCol] = editor.Text;
            if (wasNew)
            {
                Rows.Count = Rows.Count + 1;
                AfterAddRow?.Invoke(this, new RowColEventArgs(editRow, editCol));
            }
            AfterEdit?.Invoke(this, new RowColEventArgs(editRow, editCol));
        }

        // ---- painting ----

        protected override void OnPaint(PaintEventArgs e)
        {
            if (!redraw) return;
            UpdateLayout();
            Graphics g = e.Graphics;
            g.Clear(Styles.EmptyArea.BackColor.IsEmpty ? BackColor : Styles.EmptyArea.BackColor);
            int[] w = ColumnWidths();
            int y = HeaderHeight + AutoScrollPosition.Y;
            foreach (Row r in visibleRows)
            {
                int h = r.HeightDisplay;
                if (y + h > HeaderHeight && y < ClientSize.Height) PaintRow(g, r, y, h, w);
                y += h;
            }
            y = 0;
            for (int i = 0; i < Math.Min(Rows.Fixed, Rows.Count); i++)
            {
                if (!Rows[i].Visible) continue;
                PaintRow(g, Rows[i], y, Rows[i].HeightDisplay, w);
                y += Rows[i].HeightDisplay;
            }
            // Fixed3D is drawn as the same flat single line as FixedSingle, while the real grid
            // draws a three-dimensional border for it.
            if (borderStyle != BorderStyleEnum.None)
                ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            base.OnPaint(e);
        }

        private void PaintRow(Graphics g, Row r, int y, int h, int[] w)
        {
            bool fixedRow = r.Index < Rows.Fixed;
            var sel = Selection;
            int x = AutoScrollPosition.X;
            for (int c = 0; c < w.Length; c++)
            {
                if (w[c] <= 0) continue;
                var rect = new Rectangle(x, y, w[c], h);
                x += w[c];
                if (rect.Right < 0 || rect.Left > ClientSize.Width) continue;
                CellStyle style = fixedRow || c < Cols.Fixed ? Styles.Fixed : (r.Style ?? Cols[c].Style ?? Styles.Normal);
                // In the cell selection modes the stub highlights only the cursor cell, even when
                // the selection spans a range. The real grid highlights every cell of the selected
                // range.
                bool highlighted = !fixedRow && c >= Cols.Fixed && (SelectionMode == SelectionModeEnum.ListBox || SelectionMode == SelectionModeEnum.Row || SelectionMode == SelectionModeEnum.RowRange
                    ? r.Selected
                    : r.Index >= sel.TopRow && r.Index <= sel.BottomRow && c >= sel.LeftCol && c <= sel.RightCol && r.Index == cursorRow && c == cursorCol);
                if (highlighted) style = Styles.Highlight;
                Color back = style.BackColor.IsEmpty ? Styles.Normal.BackColor.IsEmpty ? BackColor : Styles.Normal.BackColor : style.BackColor;
                Color fore = style.ForeColor.IsEmpty ? ForeColor : style.ForeColor;
                using (var b = new SolidBrush(back)) g.FillRectangle(b, rect);
                using (var p = new Pen(fixedRow ? SystemColors.ControlDark : SystemColors.ControlLight))
                {
                    g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1);
                    g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1);
                }
                var content = new Rectangle(rect.X + 2, rect.Y, rect.Width - 4, rect.Height);
                if (!fixedRow && c == Tree.Column && r.IsNode)
                {
                    content.X += r.level * Indent;
                    content.Width -= r.level * Indent;
                    // Only the +/- symbols are drawn and the Lines flag is ignored, while the real
                    // grid draws connecting lines between nodes when that flag is set.
                    if ((Tree.Style & TreeStyleFlags.Symbols) != 0 && r.Node.Children > 0)
                    {
                        var box = new Rectangle(content.X + 3, rect.Y + (h - 9) / 2, 8, 8);
                        g.FillRectangle(SystemBrushes.Window, box);
                        g.DrawRectangle(SystemPens.ControlDark, box);
                        g.DrawLine(Pens.Black, box.X + 2, box.Y + 4, box.Right - 2, box.Y + 4);
                        if (r.collapsed) g.DrawLine(Pens.Black, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2);
                    }
                    content.X += Indent;
                    content.Width -= Indent;
                }
                if (r.images.TryGetValue(c, out Image img) && img != null)
                {
                    int iw = Math.Min(16, img.Width), ih = Math.Min(16, img.Height);
                    g.DrawImage(img, new Rectangle(content.X, rect.Y + (h - ih) / 2, iw, ih));
                    content.X += iw + 2;
                    content.Width -= iw + 2;
                }
                object v = r[c];
                if (v != null && content.Width > 0)
                {
                    var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine;
                    TextAlignEnum align = Cols[c].TextAlign;
                    if (align >= TextAlignEnum.CenterTop && align <= TextAlignEnum.CenterBottom) flags |= TextFormatFlags.HorizontalCenter;
                    else if (align >= TextAlignEnum.RightTop && align <= TextAlignEnum.RightBottom) flags |= TextFormatFlags.Right;
                    TextRenderer.DrawText(g, Convert.ToString(v), style.Font ?? Font, content, fore, flags);
                }
            }
        }

        protected override void OnResize(EventArgs e)
        {
            layoutDirty = true;
            base.OnResize(e);
            Invalidate();
        }

        protected override void OnScroll(ScrollEventArgs se)
        {
            base.OnScroll(se);
            Invalidate();
        }
    }
}
