// Stand-in for the ObjectListView component (BrightIdeasSoftware): a ListView over a list of model
// objects. Each row shows one object; each OLVColumn reads its cell from the object (AspectGetter or
// the property/field named by AspectName) and writes edits back (AspectPutter or that member). Cells
// of editable columns are edited in place with a text box (or the control a CellEditStarting handler
// gives); renderers draw cells when the list is owner-drawn; a RearrangingDropSink lets rows be
// dragged to another place.
namespace BrightIdeasSoftware
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Reflection;
    using System.Windows.Forms;

    public delegate object AspectGetterDelegate(object rowObject);
    public delegate void AspectPutterDelegate(object rowObject, object newValue);
    public delegate object ImageGetterDelegate(object rowObject);
    public delegate string AspectToStringConverterDelegate(object value);
    public delegate void CellEditEventHandler(object sender, CellEditEventArgs e);


    public enum DropTargetLocation { None, Background, Item, AboveItem, BelowItem, LeftOfItem, RightOfItem, SubItem }

    /// <summary>A column that takes its cells from the row objects.</summary>
    public class OLVColumn : ColumnHeader
    {
        public OLVColumn()
        {
        }

        public OLVColumn(string title, string aspectName)
        {
            Text = title;
            AspectName = aspectName;
        }

        public string AspectName { get; set; }
        public AspectGetterDelegate AspectGetter { get; set; }
        public AspectPutterDelegate AspectPutter { get; set; }
        public ImageGetterDelegate ImageGetter { get; set; }
        /// <summary>Turns a cell's value into its text (when unset, the value's own text).</summary>
        public AspectToStringConverterDelegate AspectToStringConverter { get; set; }
        public bool CellEditUseWholeCell { get; set; }
        public bool UseFiltering { get; set; } = true;
        public bool IsEditable { get; set; } = true;
        public bool FillsFreeSpace { get; set; }
        public bool Groupable { get; set; } = true;
        public BaseRenderer Renderer { get; set; }
        /// <summary>Limits of the column's width (-1: none); a column with equal limits has a fixed width.</summary>
        public int MinimumWidth { get; set; } = -1;
        public int MaximumWidth { get; set; } = -1;

        /// <summary>The width held within MinimumWidth and MaximumWidth.</summary>
        public int ClampWidth(int width)
        {
            if (MinimumWidth > 0 && width < MinimumWidth) width = MinimumWidth;
            if (MaximumWidth > 0 && width > MaximumWidth) width = MaximumWidth;
            return width;
        }

        public object GetValue(object rowObject)
        {
            if (rowObject == null) return null;
            if (AspectGetter != null) return AspectGetter(rowObject);
            if (string.IsNullOrEmpty(AspectName)) return null;
            object value = rowObject;
            foreach (var name in AspectName.Split('.'))
            {
                if (value == null) return null;
                var type = value.GetType();
                var property = type.GetProperty(name, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
                if (property != null) { value = property.GetValue(value, null); continue; }
                var field = type.GetField(name, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
                if (field != null) { value = field.GetValue(value); continue; }
                var method = type.GetMethod(name, BindingFlags.Public | BindingFlags.Instance, null, Type.EmptyTypes, null);
                value = method?.Invoke(value, null);
            }
            return value;
        }

        public string GetStringValue(object rowObject) => ValueToString(GetValue(rowObject));

        public string ValueToString(object value) => AspectToStringConverter != null ? AspectToStringConverter(value) ?? "" : System.Convert.ToString(value) ?? "";

        public void PutValue(object rowObject, object newValue)
        {
            if (rowObject == null) return;
            if (AspectPutter != null) { AspectPutter(rowObject, newValue); return; }
            // A dotted AspectName can be read step by step through GetValue but is never written
            // here, so edits to such a column are lost; ObjectListView's munger follows the path
            // and writes to its last member.
            if (string.IsNullOrEmpty(AspectName) || AspectName.Contains(".")) return;
            var type = rowObject.GetType();
            var property = type.GetProperty(AspectName, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            if (property != null && property.CanWrite) { property.SetValue(rowObject, Convert(newValue, property.PropertyType), null); return; }
            var field = type.GetField(AspectName, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            field?.SetValue(rowObject, Convert(newValue, field.FieldType));
        }

        private static object Convert(object value, Type type)
        {
            if (value == null || type.IsInstanceOfType(value)) return value;
            if (type.IsEnum) return Enum.Parse(type, value.ToString());
            return System.Convert.ChangeType(value, Nullable.GetUnderlyingType(type) ?? type);
        }
    }

    /// <summary>A cell of a row; CellPadding moves its content when drawn.</summary>
    public class OLVListSubItem : ListViewItem.ListViewSubItem
    {
        public Rectangle? CellPadding { get; set; }
        public object ModelValue { get; set; }
    }

    public class OLVListItem : ListViewItem
    {
        public OLVListItem(object rowObject)
        {
            RowObject = rowObject;
        }

        public object RowObject { get; }
    }

    public class CellEditEventArgs : EventArgs
    {
        public CellEditEventArgs(ObjectListView listView, OLVColumn column, OLVListItem item, int subItemIndex, Rectangle cellBounds, Control control)
        {
            ListView = listView;
            Column = column;
            ListViewItem = item;
            SubItemIndex = subItemIndex;
            CellBounds = cellBounds;
            Control = control;
            RowObject = item?.RowObject;
            Value = column?.GetValue(RowObject);
            NewValue = Value;
        }

        public ObjectListView ListView { get; }
        public OLVColumn Column { get; }
        public OLVListItem ListViewItem { get; }
        public int SubItemIndex { get; }
        public object RowObject { get; }
        public object Value { get; }
        public object NewValue { get; set; }
        public Rectangle CellBounds { get; }
        public Control Control { get; set; }
        public bool Cancel { get; set; }
    }

    /// <summary>The tooltip window of a list.</summary>
    public class ToolTipControl
    {
        internal ToolTipControl(ToolTip toolTip)
        {
            ToolTip = toolTip;
        }

        public ToolTip ToolTip { get; }

        /// <summary>The tooltip's window handle (the framework's ToolTip does not expose one; zero).</summary>
        public IntPtr Handle => IntPtr.Zero;
    }

    public delegate Control EditorCreatorDelegate(object model, OLVColumn column, object value);

    /// <summary>The cell editors to use per value type, for every list of the process.</summary>
    public class EditorRegistry
    {
        private readonly Dictionary<Type, EditorCreatorDelegate> creators = new Dictionary<Type, EditorCreatorDelegate>();

        public void Register(Type type, EditorCreatorDelegate creator) => creators[type] = creator;

        public Control GetEditor(object model, OLVColumn column, object value)
        {
            var type = value?.GetType() ?? typeof(string);
            // Only types registered through Register get an editor, and none are registered at
            // start, so null comes back otherwise; ObjectListView's registry starts with editors
            // for common value types such as bool, numbers, dates and enums.
            return creators.TryGetValue(type, out var creator) ? creator(model, column, value) : null;
        }
    }

    public class ToolTipShowingEventArgs : EventArgs
    {
        public ToolTipControl ToolTipControl { get; internal set; }
        public ObjectListView ListView { get; internal set; }
        public OLVColumn Column { get; internal set; }
        public object Model { get; internal set; }
        public int RowIndex { get; internal set; }
        public int ColumnIndex { get; internal set; }
        public string Text { get; set; }
    }

    public class FormatCellEventArgs : EventArgs
    {
        public ObjectListView ListView { get; internal set; }
        public OLVListItem Item { get; internal set; }
        public OLVListSubItem SubItem { get; internal set; }
        public OLVColumn Column { get; internal set; }
        public object Model { get; internal set; }
        public int ColumnIndex { get; internal set; }
        public int RowIndex { get; internal set; }
    }

    /// <summary>The list of model objects.</summary>
    public class ObjectListView : ListView, System.ComponentModel.ISupportInitialize
    {
        public enum CellEditActivateMode { None, SingleClick, DoubleClick, F2Only, SingleClickAlways }

        /// <summary>The collection the rows are built from: the caller's (SetObjects keeps it, not a copy), or the list the add, remove and move calls make.</summary>
        private IEnumerable source = new List<object>();
        /// <summary>The objects of the rows as last built.</summary>
        private List<object> objects = new List<object>();
        private readonly ToolTip toolTip = new ToolTip();

        public static EditorRegistry EditorRegistry { get; } = new EditorRegistry();
        private CellEditEventArgs editing;
        private IDropSink dropSink;
        private string lastTip;

        public ObjectListView()
        {
            View = View.Details;
            FullRowSelect = true;
            HideSelection = false;
        }

        public event CellEditEventHandler CellEditStarting;
        public event CellEditEventHandler CellEditValidating;
        public event CellEditEventHandler CellEditFinishing;
        public event CellEditEventHandler CellEditFinished;
        public event EventHandler<ToolTipShowingEventArgs> CellToolTipShowing;
        public event EventHandler<FormatCellEventArgs> FormatCell;
        public event EventHandler SelectionChanged;

        /// <summary>Every column the list knows, shown or not.</summary>
        public List<OLVColumn> AllColumns { get; } = new List<OLVColumn>();

        public CellEditActivateMode CellEditActivation { get; set; } = CellEditActivateMode.None;
        public bool CellEditUseWholeCell { get; set; }
        /// <summary>
        /// This and UseHotControls and UseFiltering are only stored: this stub highlights no hot
        /// row, shows no hot controls and filters nothing, unlike ObjectListView.
        /// </summary>
        public bool UseHotItem { get; set; }
        public bool UseHotControls { get; set; }
        public bool UseFiltering { get; set; }
        public bool UseCellFormatEvents { get; set; }
        public bool IsCellEditing => editing != null;

        public IDropSink DropSink
        {
            get => dropSink;
            set
            {
                dropSink = value;
                if (dropSink != null) dropSink.ListView = this;
                AllowDrop = dropSink != null;
            }
        }

        public object DragSource { get; set; }

        public IEnumerable Objects
        {
            get => source;
            set => SetObjects(value);
        }

        public void SetObjects(IEnumerable collection)
        {
            source = collection ?? new List<object>();
            BuildList();
        }

        /// <summary>Designer initialisation: the rows are built once the designer has set the columns.</summary>
        public void BeginInit()
        {
        }

        public void EndInit() => BuildList();

        public void AddObject(object modelObject) => AddObjects(new[] { modelObject });

        public void AddObjects(ICollection modelObjects)
        {
            objects.AddRange(modelObjects.Cast<object>());
            source = objects;
            BuildList();
        }

        public void RemoveObject(object modelObject)
        {
            objects.Remove(modelObject);
            source = objects;
            BuildList();
        }

        /// <summary>Rebuilds every row from the collection as it is now, keeping the selection.</summary>
        public void BuildList()
        {
            objects = source.Cast<object>().ToList();
            var selected = SelectedObjects.Cast<object>().ToList();
            var check = CheckedObjects.Cast<object>().ToList();
            BeginUpdate();
            try
            {
                Items.Clear();
                foreach (var model in objects) Items.Add(MakeItem(model));
                foreach (OLVListItem item in Items)
                {
                    if (selected.Contains(item.RowObject)) item.Selected = true;
                    if (CheckBoxes && check.Contains(item.RowObject)) item.Checked = true;
                }
            }
            finally
            {
                EndUpdate();
            }
            FillFreeSpace();
        }

        /// <summary>
        /// shouldPreserveState is ignored, and the selection and checks are always kept; in
        /// ObjectListView, passing false does not preserve the selection.
        /// </summary>
        public void BuildList(bool shouldPreserveState) => BuildList();

        public void RefreshObject(object modelObject) => RefreshObjects(new[] { modelObject });

        public void RefreshObjects(IList modelObjects)
        {
            foreach (var model in modelObjects.Cast<object>())
            {
                var item = ModelToItem(model);
                if (item != null) Fill(item);
            }
        }

        public OLVListItem ModelToItem(object modelObject) => Items.Cast<OLVListItem>().FirstOrDefault(i => Equals(i.RowObject, modelObject));

        public int IndexOf(object modelObject) => objects.IndexOf(modelObject);

        public object GetModelObject(int index) => index >= 0 && index < Items.Count ? ((OLVListItem)Items[index]).RowObject : null;

        public OLVListItem GetItem(int index) => index >= 0 && index < Items.Count ? (OLVListItem)Items[index] : null;

        public OLVColumn GetColumn(int index) => (OLVColumn)Columns[index];

        /// <summary>The first selected row; setting it selects that row alone.</summary>
        public OLVListItem SelectedItem
        {
            get => SelectedItems.Count == 0 ? null : (OLVListItem)SelectedItems[0];
            set
            {
                foreach (OLVListItem item in Items) item.Selected = item == value;
                value?.EnsureVisible();
            }
        }

        /// <summary>Shows the columns of AllColumns, in its order, and rebuilds the rows.</summary>
        public void RebuildColumns()
        {
            Columns.Clear();
            Columns.AddRange(AllColumns.ToArray());
            BuildList();
        }

        public object SelectedObject
        {
            get => SelectedItems.Count == 0 ? null : ((OLVListItem)SelectedItems[0]).RowObject;
            set
            {
                foreach (OLVListItem item in Items) item.Selected = value != null && Equals(item.RowObject, value);
                ModelToItem(value)?.EnsureVisible();
            }
        }

        public IList SelectedObjects
        {
            get => SelectedItems.Cast<OLVListItem>().Select(i => i.RowObject).ToList();
            set
            {
                var list = value?.Cast<object>().ToList() ?? new List<object>();
                foreach (OLVListItem item in Items) item.Selected = list.Contains(item.RowObject);
            }
        }

        public IList CheckedObjects
        {
            get => Items.Cast<OLVListItem>().Where(i => i.Checked).Select(i => i.RowObject).ToList();
            set
            {
                var list = value?.Cast<object>().ToList() ?? new List<object>();
                foreach (OLVListItem item in Items) item.Checked = list.Contains(item.RowObject);
            }
        }

        public object CheckedObject
        {
            get => CheckedObjects.Cast<object>().FirstOrDefault();
            set => CheckedObjects = value == null ? new List<object>() : new List<object> { value };
        }

        public int SelectedIndex
        {
            get => SelectedIndices.Count == 0 ? -1 : SelectedIndices[0];
            set
            {
                SelectedIndices.Clear();
                if (value >= 0 && value < Items.Count) SelectedIndices.Add(value);
            }
        }

        private OLVListItem MakeItem(object model)
        {
            var item = new OLVListItem(model);
            Fill(item);
            return item;
        }

        private void Fill(OLVListItem item)
        {
            var model = item.RowObject;
            item.SubItems.Clear();
            var columns = Columns.Cast<ColumnHeader>().OfType<OLVColumn>().ToList();
            for (int i = 0; i < columns.Count; i++)
            {
                var column = columns[i];
                var value = column.GetValue(model);
                var sub = new OLVListSubItem { Text = column.ValueToString(value), ModelValue = value };
                if (i == 0)
                {
                    item.SubItems[0] = sub;
                    var image = column.ImageGetter?.Invoke(model);
                    if (image is int index) item.ImageIndex = index;
                    else if (image is string key) item.ImageKey = key;
                }
                else item.SubItems.Add(sub);
                if (UseCellFormatEvents && FormatCell != null)
                    FormatCell(this, new FormatCellEventArgs { ListView = this, Item = item, SubItem = sub, Column = column, Model = model, ColumnIndex = i, RowIndex = item.Index >= 0 ? item.Index : objects.IndexOf(model) });
            }
        }

        private void FillFreeSpace()
        {
            var fill = Columns.Cast<ColumnHeader>().OfType<OLVColumn>().Where(c => c.FillsFreeSpace).ToList();
            if (fill.Count == 0 || View != View.Details) return;
            int used = Columns.Cast<ColumnHeader>().Where(c => !fill.Contains(c)).Sum(c => c.Width);
            int free = ClientSize.Width - used;
            if (free > 20) foreach (var c in fill) c.Width = free / fill.Count;
        }

        protected override void OnColumnWidthChanged(ColumnWidthChangedEventArgs e)
        {
            base.OnColumnWidthChanged(e);
            if (Columns[e.ColumnIndex] is OLVColumn column)
            {
                int width = column.ClampWidth(column.Width);
                if (width != column.Width) column.Width = width;
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            FillFreeSpace();
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            // Raised once for each SelectedIndexChanged, so selecting a range of rows raises it
            // several times; ObjectListView raises SelectionChanged once after a batch of
            // selection changes.
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        // In-place editing

        private bool HitCell(Point location, out OLVListItem item, out int column)
        {
            item = null;
            column = -1;
            var hit = HitTest(location);
            if (hit.Item == null) return false;
            item = (OLVListItem)hit.Item;
            column = hit.SubItem == null ? 0 : hit.Item.SubItems.IndexOf(hit.SubItem);
            return column >= 0;
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            // SingleClick acts here exactly like SingleClickAlways, so a click on any row starts
            // an edit; in ObjectListView, SingleClick starts an edit only when the clicked row is
            // already selected.
            if ((CellEditActivation == CellEditActivateMode.SingleClick || CellEditActivation == CellEditActivateMode.SingleClickAlways) && HitCell(e.Location, out var item, out var column))
                StartCellEdit(item, column);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (CellEditActivation == CellEditActivateMode.DoubleClick && HitCell(e.Location, out var item, out var column))
                StartCellEdit(item, column);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.F2 && CellEditActivation != CellEditActivateMode.None && SelectedItems.Count > 0)
                StartCellEdit((OLVListItem)SelectedItems[0], 0);
        }

        /// <summary>Opens the editor of a cell (a text box unless a CellEditStarting handler gives a control).</summary>
        public void StartCellEdit(OLVListItem item, int subItemIndex)
        {
            FinishCellEdit();
            if (item == null || subItemIndex < 0 || subItemIndex >= Columns.Count) return;
            var column = Columns[subItemIndex] as OLVColumn;
            if (column == null || !column.IsEditable) return;
            var bounds = subItemIndex == 0 ? item.GetBounds(ItemBoundsPortion.Label) : item.SubItems[subItemIndex].Bounds;
            if (subItemIndex == 0 && Columns.Count > 0) bounds.Width = Columns[0].Width - (bounds.X - item.Bounds.X);
            var value = column.GetValue(item.RowObject);
            var box = EditorRegistry.GetEditor(item.RowObject, column, value) ?? new TextBox { Font = Font };
            box.Text = Convert.ToString(value) ?? "";
            var args = new CellEditEventArgs(this, column, item, subItemIndex, bounds, box);
            CellEditStarting?.Invoke(this, args);
            if (args.Cancel || args.Control == null) return;
            editing = args;
            var control = args.Control;
            control.Bounds = bounds;
            Controls.Add(control);
            control.Focus();
            control.KeyDown += EditorKeyDown;
            control.Leave += (s, ev) => FinishCellEdit();
        }

        private void EditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter) { FinishCellEdit(); e.Handled = true; }
            else if (e.KeyCode == Keys.Escape) { CancelCellEdit(); e.Handled = true; }
        }

        /// <summary>Ends the edit in progress and writes the new value into the row object.</summary>
        public bool FinishCellEdit()
        {
            var args = editing;
            if (args == null) return true;
            args.NewValue = args.Control is ComboBox combo && combo.DropDownStyle == ComboBoxStyle.DropDownList ? combo.SelectedItem ?? combo.Text : args.Control.Text;
            CellEditValidating?.Invoke(this, args);
            if (args.Cancel) { args.Cancel = false; return false; }
            editing = null;
            CellEditFinishing?.Invoke(this, args);
            if (!args.Cancel && !ReferenceEquals(args.NewValue, args.Value) && Equals(args.Column.GetValue(args.RowObject), args.Value))
            {
                try { args.Column.PutValue(args.RowObject, args.NewValue); } catch (Exception) { }
                RefreshObject(args.RowObject);
            }
            RemoveEditor(args.Control);
            CellEditFinished?.Invoke(this, args);
            return true;
        }

        public void CancelCellEdit()
        {
            var args = editing;
            if (args == null) return;
            editing = null;
            args.Cancel = true;
            CellEditFinishing?.Invoke(this, args);
            RemoveEditor(args.Control);
            CellEditFinished?.Invoke(this, args);
        }

        private void RemoveEditor(Control control)
        {
            if (control == null) return;
            control.KeyDown -= EditorKeyDown;
            Controls.Remove(control);
            control.Dispose();
            Focus();
        }

        // Tool tips

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (CellToolTipShowing == null) return;
            string tip = null;
            if (HitCell(e.Location, out var item, out var column))
            {
                var args = new ToolTipShowingEventArgs { ToolTipControl = new ToolTipControl(toolTip), ListView = this, Column = Columns[column] as OLVColumn, Model = item.RowObject, RowIndex = item.Index, ColumnIndex = column };
                CellToolTipShowing(this, args);
                tip = args.Text;
            }
            if (tip == lastTip) return;
            lastTip = tip;
            if (string.IsNullOrEmpty(tip)) toolTip.Hide(this); else toolTip.Show(tip, this, e.X + 12, e.Y + 16);
        }

        // Owner drawing through the columns' renderers

        protected override void OnDrawColumnHeader(DrawListViewColumnHeaderEventArgs e)
        {
            e.DrawDefault = true;
            base.OnDrawColumnHeader(e);
        }

        protected override void OnDrawItem(DrawListViewItemEventArgs e)
        {
            if (View != View.Details) e.DrawDefault = true;
            base.OnDrawItem(e);
        }

        protected override void OnDrawSubItem(DrawListViewSubItemEventArgs e)
        {
            var column = e.ColumnIndex < Columns.Count ? Columns[e.ColumnIndex] as OLVColumn : null;
            var renderer = column?.Renderer;
            var model = (e.Item as OLVListItem)?.RowObject;
            if (renderer == null)
            {
                e.DrawDefault = true;
            }
            else
            {
                renderer.ListView = this;
                renderer.Column = column;
                if (renderer.RenderSubItem(e, e.Graphics, e.Bounds, model)) e.DrawDefault = true;
            }
            base.OnDrawSubItem(e);
        }

        // Dragging rows

        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            base.OnItemDrag(e);
            if (DragSource != null && e.Item is OLVListItem item)
                DoDragDrop(new DataObject(typeof(OLVListItem).FullName, item), DragDropEffects.Move);
        }

        protected override void OnDragOver(DragEventArgs e)
        {
            base.OnDragOver(e);
            dropSink?.Over(e);
        }

        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);
            dropSink?.Drop(e);
        }

        protected override void OnDragLeave(EventArgs e)
        {
            base.OnDragLeave(e);
            dropSink?.Leave();
        }

        /// <summary>Moves the objects to a new index (used when rows are rearranged).</summary>
        public void MoveObjects(int index, ICollection modelObjects)
        {
            var moving = modelObjects.Cast<object>().ToList();
            int before = objects.Take(Math.Min(index, objects.Count)).Count(o => moving.Contains(o));
            objects.RemoveAll(o => moving.Contains(o));
            objects.InsertRange(Math.Max(0, Math.Min(index - before, objects.Count)), moving);
            source = objects;
            BuildList();
            SelectedObjects = moving;
        }
    }

    /// <summary>Draws one cell: ConfigureSubItem, then the cell's text inside its padded bounds.</summary>
    public class BaseRenderer
    {
        public ObjectListView ListView { get; internal set; }
        public OLVColumn Column { get; internal set; }
        public Font Font { get; set; }
        protected DrawListViewSubItemEventArgs Event { get; private set; }

        public virtual void ConfigureSubItem(DrawListViewSubItemEventArgs e, Rectangle cellBounds, object model)
        {
            Event = e;
            Font = e.SubItem?.Font ?? ListView?.Font;
        }

        /// <summary>Draws the cell; returns true to let the list draw it the default way instead.</summary>
        public virtual bool RenderSubItem(DrawListViewSubItemEventArgs e, Graphics g, Rectangle cellBounds, object model)
        {
            ConfigureSubItem(e, cellBounds, model);
            var selected = e.Item.Selected && ListView != null && (ListView.Focused || !ListView.HideSelection);
            using (var back = new SolidBrush(selected ? SystemColors.Highlight : e.Item.BackColor))
                g.FillRectangle(back, cellBounds);
            var r = ApplyCellPadding(cellBounds);
            if (e.SubItem is OLVListSubItem sub && sub.CellPadding.HasValue)
                r = new Rectangle(r.X + sub.CellPadding.Value.X, r.Y + sub.CellPadding.Value.Y, Math.Max(0, r.Width - sub.CellPadding.Value.X), r.Height);
            // Only the text is drawn, with no row image or check box, unlike ObjectListView's
            // BaseRenderer, which also draws the cell's image.
            DrawText(g, r, e.SubItem?.Text ?? "");
            return false;
        }

        /// <summary>
        /// Returns the bounds unchanged; ObjectListView's renderer shrinks them by the cell padding
        /// set on the list or the column.
        /// </summary>
        public virtual Rectangle ApplyCellPadding(Rectangle r) => r;

        public virtual void DrawText(Graphics g, Rectangle r, string txt)
        {
            var color = Event != null && Event.Item.Selected ? SystemColors.HighlightText : (Event?.SubItem?.ForeColor ?? SystemColors.WindowText);
            TextRenderer.DrawText(g, txt, Font ?? SystemFonts.DefaultFont, r, color, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
        }
    }

    public interface IDropSink
    {
        ObjectListView ListView { get; set; }
        void Over(DragEventArgs e);
        void Drop(DragEventArgs e);
        void Leave();
    }

    /// <summary>Lets the rows of a list be dragged to another place in it, with a mark where they will go.</summary>
    public class RearrangingDropSink : IDropSink
    {
        private readonly bool acceptDropsFromOtherLists;

        public RearrangingDropSink()
        {
        }

        public RearrangingDropSink(bool acceptDropsFromOtherLists)
        {
            this.acceptDropsFromOtherLists = acceptDropsFromOtherLists;
        }

        public ObjectListView ListView { get; set; }
        public OLVListItem DropTargetItem { get; private set; }
        public DropTargetLocation DropTargetLocation { get; private set; }

        public void Over(DragEventArgs e)
        {
            var dragged = e.Data.GetData(typeof(OLVListItem).FullName) as OLVListItem;
            if (dragged == null || (!acceptDropsFromOtherLists && dragged.ListView != ListView)) { e.Effect = DragDropEffects.None; return; }
            e.Effect = DragDropEffects.Move;
            var point = ListView.PointToClient(new Point(e.X, e.Y));
            var hit = ListView.HitTest(point);
            DropTargetItem = hit.Item as OLVListItem;
            if (DropTargetItem == null) DropTargetLocation = ListView.Items.Count > 0 ? DropTargetLocation.BelowItem : DropTargetLocation.Background;
            else DropTargetLocation = point.Y < DropTargetItem.Bounds.Top + DropTargetItem.Bounds.Height / 2 ? DropTargetLocation.AboveItem : DropTargetLocation.BelowItem;
            ListView.Invalidate();
            ListView.Update();
            using (var g = ListView.CreateGraphics()) DrawFeedback(g, ListView.ClientRectangle);
        }

        public void Drop(DragEventArgs e)
        {
            var dragged = e.Data.GetData(typeof(OLVListItem).FullName) as OLVListItem;
            if (dragged == null) return;
            int index = DropTargetItem == null ? ListView.Items.Count : DropTargetItem.Index + (DropTargetLocation == DropTargetLocation.BelowItem ? 1 : 0);
            // Only the one dragged row moves; ObjectListView drags and moves every selected row
            // together.
            ListView.MoveObjects(index, new[] { dragged.RowObject });
            Leave();
        }

        public void Leave()
        {
            DropTargetItem = null;
            DropTargetLocation = DropTargetLocation.None;
            ListView?.Invalidate();
        }

        public virtual void DrawFeedback(Graphics g, Rectangle bounds)
        {
            var item = DropTargetItem;
            if (item == null) return;
            int y = DropTargetLocation == DropTargetLocation.AboveItem ? item.Bounds.Top : item.Bounds.Bottom;
            using (var pen = new Pen(SystemColors.Highlight, 2)) g.DrawLine(pen, item.Bounds.Left, y, item.Bounds.Right, y);
        }
    }

    /// <summary>Marks a list's rows as draggable.</summary>
    public class SimpleDragSource
    {
        public SimpleDragSource()
        {
        }

        public SimpleDragSource(bool refreshAfterDrop)
        {
            RefreshAfterDrop = refreshAfterDrop;
        }

        /// <summary>
        /// Only stored: nothing here reads it, whereas ObjectListView refreshes the list after a
        /// drop when it is set.
        /// </summary>
        public bool RefreshAfterDrop { get; set; }
    }
}
