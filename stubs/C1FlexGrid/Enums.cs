// Stand-in for the commercial C1.Win.C1FlexGrid grid (not served): the enumerations its callers
// (010 ucVars/ucFunctions, 002 FormCodeLoop) name.
using System;

namespace C1.Win.C1FlexGrid
{
    public enum AllowDraggingEnum { None, Columns, Rows, Both }
    public enum AllowSortingEnum { None, SingleColumn, MultiColumn }
    public enum AllowMergingEnum { None, Free, RestrictRows, RestrictCols, RestrictAll }
    public enum AutoSearchEnum { None, FromTop, FromCursor }
    public enum SelectionModeEnum { Default, Cell, CellRange, Row, RowRange, Column, ColumnRange, ListBox }
    public enum DrawModeEnum { Normal, OwnerDraw }
    public enum FocusRectEnum { None, Light, Heavy, Solid }
    public enum VisualStyle { Custom, System }
    public enum TextAlignEnum { LeftTop, LeftCenter, LeftBottom, CenterTop, CenterCenter, CenterBottom, RightTop, RightCenter, RightBottom, GeneralTop, GeneralCenter, GeneralBottom }
    public enum HitTestTypeEnum { None, Cell, ColumnHeader, RowHeader, TopLeft, EmptyArea }
    public enum NodeTypeEnum { Root, Parent, FirstChild, LastChild, FirstSibling, LastSibling, PreviousSibling, NextSibling }
    public enum NodeMoveEnum { Out, In, Up, Down, First, Last }

    /// <summary>How the tree column draws: connecting lines, +/- symbols, lines to leaves.</summary>
    [Flags]
    public enum TreeStyleFlags
    {
        None = 0,
        Lines = 1,
        Symbols = 2,
        Leaf = 4,
        Complete = Lines | Symbols,
        CompleteLeaf = Lines | Symbols | Leaf
    }

    /// <summary>
    /// Only three flags are defined here, while the real SortFlags also has others, such as
    /// IgnoreCase.
    /// </summary>
    [Flags]
    public enum SortFlags { None = 0, Ascending = 1, Descending = 2 }
}

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D }
}
