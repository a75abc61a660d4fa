// Stand-in for the commercial C1.Win.C1FlexGrid grid (not served): rows, columns, tree nodes,
// cell ranges and styles as its callers (010 ucVars/ucFunctions, 002 FormCodeLoop) use them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public struct CellRange
    {
        public int TopRow, BottomRow, LeftCol, RightCol;
        public CellRange(int r1, int c1, int r2, int c2)
        {
            TopRow = Math.Min(r1, r2); BottomRow = Math.Max(r1, r2);
            LeftCol = Math.Min(c1, c2); RightCol = Math.Max(c1, c2);
        }
    }

    public class CellBorder
    {
        public Color Color { get; set; } = SystemColors.ControlDark;
    }

    public class CellStyle
    {
        public CellStyle(string name) { Name = name; }
        public string Name { get; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public Font Font { get; set; }
        public CellBorder Border { get; } = new CellBorder();
    }

    public class CellStyleCollection : IEnumerable<CellStyle>
    {
        private readonly Dictionary<string, CellStyle> styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        internal CellStyleCollection()
        {
            Normal = Add("Normal");
            Fixed = Add("Fixed");
            Fixed.BackColor = SystemColors.Control;
            Highlight = Add("Highlight");
            Highlight.BackColor = SystemColors.Highlight;
            Highlight.ForeColor = SystemColors.HighlightText;
            EmptyArea = Add("EmptyArea");
            EmptyArea.BackColor = SystemColors.AppWorkspace;
        }
        public CellStyle Normal { get; }
        public CellStyle Fixed { get; }
        public CellStyle Highlight { get; }
        public CellStyle EmptyArea { get; }
        /// <summary>The style of that name, or null when there is none.</summary>
        public CellStyle this[string name] => styles.TryGetValue(name, out var s) ? s : null;
        public CellStyle Add(string name)
        {
            var s = new CellStyle(name);
            styles[name] = s;
            return s;
        }
        public IEnumerator<CellStyle> GetEnumerator() => styles.Values.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class GridTree
    {
        private readonly C1FlexGrid grid;
        private int column;
        private TreeStyleFlags style = TreeStyleFlags.Complete;
        internal GridTree(C1FlexGrid g) { grid = g; }
        public int Column { get => column; set { column = value; grid.Invalidate(); } }
        public TreeStyleFlags Style { get => style; set { style = value; grid.Invalidate(); } }
    }

    public class Column
    {
        internal Column(C1FlexGrid g) { Grid = g; }
        public C1FlexGrid Grid { get; }
        public int Index => Grid.Cols.IndexOf(this);
        public string Caption { get => Grid.GetData(0, Index) as string ?? ""; set => Grid.SetData(0, Index, value); }
        public string Name { get; set; }
        private int width = -1;
        /// <summary>-1 means the grid's default width.</summary>
        public int Width { get => width; set { width = value; Grid.LayoutChanged(); } }
        internal int WidthDisplay => !Visible ? 0 : width >= 0 ? width : Grid.Cols.DefaultSize;
        public TextAlignEnum TextAlign { get; set; } = TextAlignEnum.LeftCenter;
        private bool visible = true;
        public bool Visible { get => visible; set { visible = value; Grid.LayoutChanged(); } }
        public bool AllowEditing { get; set; } = true;
        public bool AllowSorting { get; set; } = true;
        public bool AllowDragging { get; set; } = true;
        public CellStyle Style { get; set; }
        /// <summary>How the grid was last sorted by this column.</summary>
        public SortFlags Sort { get; set; }
    }

    public class ColumnCollection : IEnumerable<Column>
    {
        private readonly C1FlexGrid grid;
        private readonly List<Column> cols = new List<Column>();
        internal ColumnCollection(C1FlexGrid g) { grid = g; }
        public int DefaultSize { get; set; } = 95;
        /// <summary>
        /// The fixed column count starts at 0 in this stub, unlike C1FlexGrid, where a new grid has
        /// one fixed column on the left.
        /// </summary>
        public int Fixed { get; set; }
        public Column this[int index] => cols[index];
        public int IndexOf(Column c) => cols.IndexOf(c);
        public int Count
        {
            get => cols.Count;
            set
            {
                while (cols.Count < value) cols.Add(new Column(grid));
                while (cols.Count > value) { grid.RemoveColumnData(cols.Count - 1); cols.RemoveAt(cols.Count - 1); }
                grid.LayoutChanged();
            }
        }
        /// <summary>Adds one column at the end.</summary>
        public Column Add() { Count = Count + 1; return cols[cols.Count - 1]; }
        /// <summary>Adds that many columns at the end; returns the last one.</summary>
        public Column Add(int count) { Count = Count + count; return cols.Count > 0 ? cols[cols.Count - 1] : null; }
        public IEnumerator<Column> GetEnumerator() => cols.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Row
    {
        internal readonly List<object> cells = new List<object>();
        internal readonly Dictionary<int, Image> images = new Dictionary<int, Image>();
        internal bool collapsed;
        internal int level;
        private bool isNode;
        private Node node;
        private bool visible = true;
        internal Row(C1FlexGrid g) { Grid = g; }

        public C1FlexGrid Grid { get; }
        public int Index => Grid.Rows.IndexOf(this);
        public object UserData { get; set; }
        public CellStyle Style { get => style; set { style = value; Grid.Invalidate(); } }
        private CellStyle style;
        public bool Visible { get => visible; set { visible = value; Grid.LayoutChanged(); } }
        public int Height { get; set; } = -1;
        internal int HeightDisplay => Height >= 0 ? Height : Grid.Rows.DefaultSize;

        /// <summary>The new-row template at the bottom of a grid that lets the user add rows.</summary>
        public bool IsNew => Grid.AllowAddNew && Index == Grid.Rows.Count - 1 && Index >= Grid.Rows.Fixed;

        public bool Selected
        {
            get => Grid.Rows.IsSelected(this);
            set => Grid.Rows.SetSelected(this, value);
        }

        /// <summary>A node row takes part in the tree; its level says how deep.</summary>
        public bool IsNode
        {
            get => isNode;
            set { isNode = value; Grid.LayoutChanged(); }
        }

        /// <summary>The node of this row, or null for a plain row.</summary>
        public Node Node => isNode ? (node ?? (node = new Node(this))) : null;

        public object this[int col]
        {
            get => col < cells.Count ? cells[col] : null;
            set
            {
                while (cells.Count <= col) cells.Add(null);
                cells[col] = value;
                Grid.Invalidate();
            }
        }
    }

    /// <summary>
    /// A row seen as a tree node. The tree is the order and the levels of the node rows: a node's
    /// children are the node rows below it, one level deeper, before the next row at its level or
    /// higher; plain rows below a node belong to it.
    /// </summary>
    public class Node
    {
        internal Node(Row r) { Row = r; }
        public Row Row { get; }
        private C1FlexGrid Grid => Row.Grid;

        public int Level
        {
            get => Row.level;
            set { Row.level = value; Grid.LayoutChanged(); }
        }

        public Image Image
        {
            get { Row.images.TryGetValue(Grid.Tree.Column, out var i); return i; }
            set { Row.images[Grid.Tree.Column] = value; Grid.Invalidate(); }
        }

        public object Data { get => Row[Grid.Tree.Column]; set => Row[Grid.Tree.Column] = value; }
        public object Key { get; set; }

        /// <summary>Number of direct child nodes.</summary>
        public int Children => ChildNodes().Count;

        public bool Collapsed
        {
            get => Row.collapsed;
            set
            {
                if (Row.collapsed == value) return;
                var e = new RowColEventArgs(Row.Index, Grid.Tree.Column);
                Grid.RaiseBeforeCollapse(e);
                if (e.Cancel) return;
                Row.collapsed = value;
                Grid.LayoutChanged();
                Grid.RaiseAfterCollapse(new RowColEventArgs(Row.Index, Grid.Tree.Column));
            }
        }

        public bool Expanded { get => !Collapsed; set => Collapsed = !value; }

        /// <summary>Rows from this node to its last descendant, all columns.</summary>
        public CellRange GetCellRange()
        {
            int top = Row.Index;
            return new CellRange(top, 0, LastDescendantIndex(), Math.Max(0, Grid.Cols.Count - 1));
        }

        internal int LastDescendantIndex()
        {
            var rows = Grid.Rows;
            int i = Row.Index + 1;
            while (i < rows.Count && (!rows[i].IsNode || rows[i].level > Level)) i++;
            return i - 1;
        }

        internal List<Node> ChildNodes()
        {
            var list = new List<Node>();
            var rows = Grid.Rows;
            int last = LastDescendantIndex();
            for (int i = Row.Index + 1; i <= last; i++)
                if (rows[i].IsNode && rows[i].level == Level + 1) list.Add(rows[i].Node);
            return list;
        }

        private Node ParentNode()
        {
            var rows = Grid.Rows;
            for (int i = Row.Index - 1; i >= rows.Fixed; i--)
                if (rows[i].IsNode && rows[i].level < Level) return rows[i].level == Level - 1 ? rows[i].Node : null;
            return null;
        }

        private List<Node> Siblings()
        {
            var p = ParentNode();
            if (p != null) return p.ChildNodes();
            var list = new List<Node>();
            var rows = Grid.Rows;
            for (int i = rows.Fixed; i < rows.Count; i++)
                if (rows[i].IsNode && rows[i].level == Level) list.Add(rows[i].Node);
            return list;
        }

        public Node GetNode(NodeTypeEnum which)
        {
            switch (which)
            {
                case NodeTypeEnum.Parent: return ParentNode();
                case NodeTypeEnum.Root:
                    {
                        Node n = this;
                        for (Node p = n.ParentNode(); p != null; p = p.ParentNode()) n = p;
                        return n;
                    }
                case NodeTypeEnum.FirstChild: { var c = ChildNodes(); return c.Count > 0 ? c[0] : null; }
                case NodeTypeEnum.LastChild: { var c = ChildNodes(); return c.Count > 0 ? c[c.Count - 1] : null; }
                default:
                    {
                        var s = Siblings();
                        int i = s.IndexOf(this);
                        switch (which)
                        {
                            case NodeTypeEnum.FirstSibling: return s[0];
                            case NodeTypeEnum.LastSibling: return s[s.Count - 1];
                            case NodeTypeEnum.PreviousSibling: return i > 0 ? s[i - 1] : null;
                            case NodeTypeEnum.NextSibling: return i + 1 < s.Count ? s[i + 1] : null;
                        }
                        return null;
                    }
            }
        }

        /// <summary>Adds a node relative to this one and puts data in its tree cell.</summary>
        public Node AddNode(NodeTypeEnum where, object data)
        {
            int index, level;
            switch (where)
            {
                case NodeTypeEnum.FirstChild: index = Row.Index + 1; level = Level + 1; break;
                case NodeTypeEnum.LastChild: index = LastDescendantIndex() + 1; level = Level + 1; break;
                case NodeTypeEnum.PreviousSibling: index = Row.Index; level = Level; break;
                case NodeTypeEnum.NextSibling: index = LastDescendantIndex() + 1; level = Level; break;
                default: throw new ArgumentException("AddNode: " + where);
            }
            Row r = Grid.Rows.Insert(index);
            r.level = level;
            r.IsNode = true;
            if (data != null) r[Grid.Tree.Column] = data;
            return r.Node;
        }

        /// <summary>Removes this node's row and the rows of its descendants.</summary>
        public void RemoveNode()
        {
            int top = Row.Index;
            Grid.Rows.RemoveRange(top, LastDescendantIndex() - top + 1);
        }

        /// <summary>Moves the node with its descendants among its siblings.</summary>
        public void Move(NodeMoveEnum how)
        {
            var s = Siblings();
            int i = s.IndexOf(this);
            Node other;
            // Only Up, Down, First and Last are handled here: any other NodeMoveEnum value, such
            // as In or Out, throws ArgumentException in this stub, unlike C1FlexGrid, which moves
            // the node one level in or out.
            if (how == NodeMoveEnum.Up) other = i > 0 ? s[i - 1] : null;
            else if (how == NodeMoveEnum.Down) other = i + 1 < s.Count ? s[i + 1] : null;
            else if (how == NodeMoveEnum.First) other = i > 0 ? s[0] : null;
            else if (how == NodeMoveEnum.Last) other = i + 1 < s.Count ? s[s.Count - 1] : null;
            else throw new ArgumentException("Move: " + how);
            if (other == null) return;
            int top = Row.Index, count = LastDescendantIndex() - top + 1;
            var block = Grid.Rows.Take(top, count);
            int at = how == NodeMoveEnum.Up || how == NodeMoveEnum.First ? other.Row.Index : other.LastDescendantIndex() + 1;
            Grid.Rows.Put(at, block);
        }

        /// <summary>Expands the ancestors and scrolls the row into view.</summary>
        public void EnsureVisible()
        {
            for (Node p = ParentNode(); p != null; p = p.ParentNode()) p.Expanded = true;
            Grid.ShowRow(Row.Index);
        }

        public void Select()
        {
            Grid.Select(Row.Index, Grid.Tree.Column);
        }
    }

    public class RowCollection : IEnumerable<Row>
    {
        private readonly C1FlexGrid grid;
        private readonly List<Row> rows = new List<Row>();
        private readonly List<Row> selected = new List<Row>();
        internal RowCollection(C1FlexGrid g) { grid = g; }

        public int DefaultSize { get; set; } = 19;
        public int Fixed { get; set; } = 1;
        public Row this[int index] => rows[index];
        public int IndexOf(Row r) => rows.IndexOf(r);

        public int Count
        {
            get => rows.Count;
            set
            {
                while (rows.Count < value) rows.Add(new Row(grid));
                if (rows.Count > value) RemoveRange(value, rows.Count - value);
                grid.LayoutChanged();
            }
        }

        /// <summary>The selected rows, top to bottom.</summary>
        public IList<Row> Selected
        {
            get
            {
                selected.RemoveAll(r => !rows.Contains(r));
                selected.Sort((a, b) => a.Index.CompareTo(b.Index));
                return selected.AsReadOnly();
            }
        }

        internal bool IsSelected(Row r) => selected.Contains(r);
        internal void SetSelected(Row r, bool value)
        {
            if (value && !selected.Contains(r)) selected.Add(r);
            if (!value) selected.Remove(r);
            grid.Invalidate();
        }
        internal void ClearSelection() { selected.Clear(); grid.Invalidate(); }

        public Row Add() { return Insert(rows.Count); }

        public Row Insert(int index)
        {
            var r = new Row(grid);
            rows.Insert(index, r);
            grid.LayoutChanged();
            return r;
        }

        public void Remove(int index) { RemoveRange(index, 1); }

        public void RemoveRange(int index, int count)
        {
            for (int i = 0; i < count; i++) selected.Remove(rows[index + i]);
            rows.RemoveRange(index, count);
            grid.LayoutChanged();
        }

        internal List<Row> Take(int index, int count)
        {
            var block = rows.GetRange(index, count);
            rows.RemoveRange(index, count);
            return block;
        }

        internal void Put(int index, List<Row> block)
        {
            rows.InsertRange(Math.Min(index, rows.Count), block);
            grid.LayoutChanged();
        }

        internal void Reorder(List<Row> newOrder)
        {
            rows.Clear();
            rows.AddRange(newOrder);
            grid.LayoutChanged();
        }

        public IEnumerator<Row> GetEnumerator() => rows.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);

    public class BeforeMouseDownEventArgs : MouseEventArgs
    {
        public BeforeMouseDownEventArgs(MouseButtons button, int clicks, int x, int y, int delta) : base(button, clicks, x, y, delta) { }
        public bool Cancel { get; set; }
    }

    public delegate void BeforeMouseDownEventHandler(object sender, BeforeMouseDownEventArgs e);

    public class HitTestInfo
    {
        internal HitTestInfo(HitTestTypeEnum type, int row, int col, Point p) { Type = type; Row = row; Column = col; Point = p; }
        public HitTestTypeEnum Type { get; }
        public int Row { get; }
        public int Column { get; }
        public Point Point { get; }
        public int X => Point.X;
        public int Y => Point.Y;
    }
}
