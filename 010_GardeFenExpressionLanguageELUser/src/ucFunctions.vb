' Shows a filterable tree of expression-language functions, grouped under nested category rows, in
' a read-only grid, and raises ItemDblClick with a function's name-and-arguments text when a leaf
' row is double-clicked. Init stores the function collection, applies localized captions, empties
' the grid and rebuilds it. AddItemToLVFuncs filters each entry and calls AddCategoriesToLv to
' find or create its category chain before hanging the function row under the deepest category.
' Hovering a function's name cell stores its signature and description, and Timer1 later shows
' them as a tooltip. Row 0 is the grid's header row, so every row loop starts at 1.
Option Strict On
Option Explicit On 

Imports RDBusinessLogic = GardeFen.Configurator.RDBusinessLogic
Imports RDConfig = GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility
Imports C1.Win.C1FlexGrid

Public Class ucFunctions
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Payload for ItemDblClick; Text is column 0 of the double-clicked row, which for function
    ''' rows is the entry's NameWithArgs.
    ''' </summary>
    Public Class ItemDblClickArgs
        Private ReadOnly m_Text As String
        Public Sub New(ByVal sText As String)
            m_Text = sText
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return m_Text
            End Get
        End Property
    End Class
    Public Event ItemDblClick(ByVal sender As Object, e As ItemDblClickArgs)
    ''' <summary>
    ''' Lets callers raise ItemDblClick with this control as sender, the same way the double-click
    ''' handler does.
    ''' </summary>
    Public Sub OnItemDblClick(e As ItemDblClickArgs)
        RaiseEvent ItemDblClick(Me, e)
    End Sub
    ''' <summary>
    ''' Values match grid column indexes: eName is column 0 and eDescription is column 1.
    ''' </summary>
    Private Enum Columns
        eName
        eDescription
    End Enum
    ''' <summary>
    ''' Default captions and widths, read by index in InternalInit; InitLanguage later overwrites
    ''' the captions with localized text.
    ''' </summary>
    Private ReadOnly ColumnNames() As String = {"Name", "Description"}
    Private ReadOnly ColumnWidth() As Integer = {200, 300}

    ''' <summary>
    ''' Set by Init and enumerated by AddItemToLVFuncs; each element is cast to
    ''' ELUtil.FunctionEntry, and any other element type throws there.
    ''' </summary>
    Private m_FuncList As ICollection
    Private m_ToolTipShown As Boolean
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InternalInit()

    End Sub
    ''' <summary>
    ''' Lets Clear queue a call to itself on the grid's UI thread.
    ''' </summary>
    Private Delegate Sub _delegateClear()

    Private Sub InitLanguage()
        Me.LvFuncs.Cols(0).Caption = LanguageContext.LNG("cmn_name", "Name")
        Me.LvFuncs.Cols(1).Caption = LanguageContext.LNG("cmn_description", "Description")
    End Sub
    ''' <summary>
    ''' One-time grid setup run from the constructor: list-style selection with editing, dragging,
    ''' sorting and merging all off, and a tree drawn in column 0.
    ''' </summary>
    Private Sub InternalInit()
        '---
        LvFuncs.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        LvFuncs.FocusRect = FocusRectEnum.None
        LvFuncs.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        LvFuncs.AllowDragging = AllowDraggingEnum.None
        LvFuncs.AllowEditing = False
        LvFuncs.AllowAddNew = False
        LvFuncs.AllowDelete = False
        LvFuncs.AllowMerging = AllowMergingEnum.None
        LvFuncs.AllowSorting = AllowSortingEnum.None

        LvFuncs.AutoResize = True
        LvFuncs.AutoClipboard = True
        LvFuncs.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.None
        LvFuncs.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        LvFuncs.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.Normal

        ' Adds the two columns configured just below.
        LvFuncs.Cols.Add(2)

        Dim Col As Column

        Col = LvFuncs.Cols(0)
        Col.Caption = ColumnNames(0)
        Col.Width = ColumnWidth(0)
        Col.TextAlign = TextAlignEnum.LeftCenter
        Col = LvFuncs.Cols(1)
        Col.Caption = ColumnNames(1)
        Col.Width = ColumnWidth(1)
        Col.TextAlign = TextAlignEnum.LeftCenter

        ' The last column widens to take up any leftover width.
        LvFuncs.ExtendLastCol = True   ' filling the empty area

        LvFuncs.Tree.Column = 0
        LvFuncs.Tree.Style = TreeStyleFlags.CompleteLeaf

    End Sub
    ''' <summary>
    ''' Tooltip text held between a mouse-enter event and the Timer1 tick that displays it.
    ''' </summary>
    Private m_LastTooltipTitle As String
    Private m_LastTooltipString As String
    ''' <summary>
    ''' Rebuilds the grid for the given function collection, showing only entries allowed by
    ''' tierLevel and Filter; returns True on success, and if the error handler returns, the
    ''' function ends with the default False.
    ''' </summary>
    Public Function Init(ByVal funcList As ICollection, ByVal tierLevel As Integer, ByVal Filter As String) As Boolean
        Dim iPos = 0
        Try

            m_FuncList = funcList
            iPos = 10
            InitLanguage()
            iPos = 20
            ' Clear keeps only the header row, so the rebuild starts from an empty tree and
            ' repeated calls do not duplicate rows.
            Clear()
            LvFuncs.SuspendLayout()

            iPos = 50

            AddItemToLVFuncs(Filter, tierLevel)
            iPos = 60
            ' Rows are sized to their content after all rows have been added.
            LvFuncs.AutoSizeRows()

            Return True

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        Finally
            LvFuncs.ResumeLayout()
        End Try


    End Function
    Public Sub ExpandAll()
        DoExpandAll()
    End Sub
    Public Sub CollapseAll()
        DoCollapseAll()
    End Sub
    ''' <summary>
    ''' Expands every row that carries a tree node; rows without a node are skipped.
    ''' </summary>
    Private Sub DoExpandAll()
        LvFuncs.SuspendLayout()

        For i As Integer = 1 To LvFuncs.Rows.Count - 1
            Dim Row = LvFuncs.Rows(i)
            If Row.Node Is Nothing Then Continue For

            Row.Node.Expanded = True

        Next i

        LvFuncs.ResumeLayout()

    End Sub

    Private Sub DoCollapseAll()
        LvFuncs.SuspendLayout()

        For i As Integer = 1 To LvFuncs.Rows.Count - 1
            Dim Row = LvFuncs.Rows(i)
            If Row.Node Is Nothing Then Continue For

            Row.Node.Expanded = False
        Next i

        LvFuncs.ResumeLayout()
    End Sub
    Private Sub DoSelectAll()
        LvFuncs.SuspendLayout()

        For i As Integer = 1 To LvFuncs.Rows.Count - 1
            Dim Row = LvFuncs.Rows(i)
            Row.Selected = True
        Next i
        LvFuncs.ResumeLayout()
    End Sub
    Private Sub DoUnselectAll()
        LvFuncs.SuspendLayout()

        For i As Integer = 1 To LvFuncs.Rows.Count - 1
            Dim Row = LvFuncs.Rows(i)
            Row.Selected = False
        Next i
        LvFuncs.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Safe to call from a worker thread: it re-queues itself on the grid's thread with BeginInvoke
    ''' and does nothing once the control is disposed or disposing.
    ''' </summary>
    Public Sub Clear()
        If IsClosing() Then Exit Sub
        If LvFuncs.InvokeRequired Then
            Dim d = New _delegateClear(AddressOf Clear)
            LvFuncs.BeginInvoke(d)
        Else
            If LvFuncs.IsDisposed Then Exit Sub
            Me.SuspendLayout()
            LvFuncs.SuspendLayout()
            ' Setting the count to 1 removes every data row and keeps header row 0.
            LvFuncs.Rows.Count = 1
            LvFuncs.ResumeLayout()

            Me.ResumeLayout()
        End If
    End Sub
    Private Function IsClosing() As Boolean
        If Me.IsDisposed OrElse Me.Disposing Then Return True
        Return False
    End Function
    Private Sub DisposeAll()
    End Sub
    ''' <summary>
    ''' Returns the index of the first data row whose cell in colIndex equals text, ignoring case,
    ''' or -1. Every row in the grid is searched, category and function rows alike, whatever their
    ''' parent.
    ''' </summary>
    Private Function rowIndexOfInListView(ByVal text As String, ByVal colIndex As Integer) As Integer
        For i As Integer = 1 To LvFuncs.Rows.Count - 1
            Dim Row = LvFuncs.Rows(i)
            Dim str = CStr(Row(colIndex))
            If text.Equals(str, StringComparison.OrdinalIgnoreCase) Then Return Row.Index

        Next i
        Return -1 'not found

    End Function
    ''' <summary>
    ''' Adds one function row per accepted entry. An entry is skipped when its description starts
    ''' with "*", when licenseLevel is below its LicenseLevel (level 2 against an entry of level 3
    ''' skips it), or when Filter is not empty and matches neither its NameWithArgs nor its
    ''' Description.
    ''' </summary>
    Private Sub AddItemToLVFuncs(ByVal Filter As String, ByVal licenseLevel As Integer)
        Dim iPos = 0
        Try
            Dim catHelper As RDConfig.CategoryHelper

            For Each fnEntry As ELUtil.FunctionEntry In m_FuncList
                If fnEntry.Description.StartsWith("*") Then Continue For 'this is a hack to exclude undocumented functions 

                If licenseLevel < fnEntry.LicenseLevel Then Continue For 'Skip this tagname if customer license isnt owned by customer
                If Filter <> "" Then
                    Dim Accept = False
                    If VBNetUtility.IsTagInString(fnEntry.NameWithArgs, Filter) Then Accept = True
                    If VBNetUtility.IsTagInString(fnEntry.Description, Filter) Then Accept = True
                    If Accept = False Then Continue For
                End If

                ' first add all the categories
                catHelper = New RDConfig.CategoryHelper(fnEntry.Category)
                iPos = 40
                ' Returns the row of the deepest category in the entry's category path; Nothing
                ' means the category lookup failed, and the entry is left out.
                Dim parentRow = AddCategoriesToLv(catHelper)

                If parentRow Is Nothing Then Continue For
                iPos = 60
                ' The function becomes the last child of its category, so functions keep the order
                ' in which m_FuncList yields them.
                Dim ChildRow1 = parentRow.Node.AddNode(NodeTypeEnum.LastChild, Nothing).Row
                ChildRow1.IsNode = True
                ChildRow1.Node.Image = RDConfig.RDImageListManager.GetImageList.Images(RDConfig.RDImageListManager.GetImageIndex(RDConfig.GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXPRESSION))

                ChildRow1(0) = fnEntry.NameWithArgs
                ChildRow1(1) = fnEntry.Description
                iPos = 70
                ' UserData holds the FunctionEntry. The tooltip, F1 and menu handlers read it, and
                ' rows without it are treated as category rows.
                ChildRow1.UserData = fnEntry
                ' The function's own category row starts collapsed.
                parentRow.Node.Collapsed = True
            Next fnEntry
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Walks the category path from outermost to innermost and reuses or creates a row for each
    ''' level. For a path "Math" then "Trig" on an empty grid, "Math" becomes a top-level row,
    ''' "Trig" becomes its child, and the "Trig" row is returned.
    ''' </summary>
    Private Function AddCategoriesToLv(ByVal catHelper As RDConfig.CategoryHelper) As C1.Win.C1FlexGrid.Row
        Dim iPos As Int32


        Try
            Dim ParentRow As Row = Nothing
            Dim LastRowCategory As Row = Nothing

            For Each catEntry As RDConfig.Category In catHelper
                ' The lookup matches by text anywhere in the grid, so an existing row with the
                ' same name is reused whatever its position in the tree.
                Dim iRowIndex As Integer = rowIndexOfInListView(catEntry.Text, Columns.eName)
                ' First level of the path, not yet in the grid: it is added as a top-level row.
                If iRowIndex = -1 AndAlso LastRowCategory Is Nothing Then
                    iPos = 40
                    ParentRow = LvFuncs.AddItem(catEntry.Text)
                    ParentRow.IsNode = True
                    ParentRow.Node.Image = RDConfig.RDImageListManager.GetImageList.Images(RDConfig.RDImageListManager.GetImageIndex(RDConfig.GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FOLDER_CLOSED))
                ElseIf iRowIndex = -1 AndAlso Not LastRowCategory Is Nothing Then
                    iPos = 50
                    ParentRow = LastRowCategory.Node.AddNode(NodeTypeEnum.LastChild, Nothing).Row
                    ParentRow.IsNode = True
                    ParentRow.Node.Image = RDConfig.RDImageListManager.GetImageList.Images(RDConfig.RDImageListManager.GetImageIndex(RDConfig.GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FOLDER_CLOSED))
                    ParentRow(0) = catEntry.Text
                Else ' category is already in place
                    iPos = 80
                    ParentRow = LvFuncs.Rows(iRowIndex)
                End If

                ' The next level of the path attaches under this row.
                LastRowCategory = ParentRow

            Next catEntry
            Return ParentRow
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Fires after the delay started on mouse-enter and shows the stored signature as the title and
    ''' the description as the body, then stops so the tooltip is set only once per hover.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ToolTip1.Hide(LvFuncs)
            ToolTip1.ToolTipTitle = ""
            ToolTip1.ToolTipTitle = m_LastTooltipTitle
            ToolTip1.SetToolTip(LvFuncs, m_LastTooltipString)
        Catch ex As Exception
        End Try
        Timer1.Stop()
    End Sub


#Region "Delete tooltip popup after a small timeout"
    ''' <summary>
    ''' Hovering starts a delayed tooltip only over column 0 of a function row; category rows, other
    ''' columns and positions outside any row hide the tooltip and cancel any pending tick.
    ''' </summary>
    Private Sub LvFuncs_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles LvFuncs.MouseEnterCell
        Dim iPos As Int32
        Try
            Dim fnEntry As ELUtil.FunctionEntry = Nothing

            Try
                iPos = 10
                ' The inner Try lets a bad row index or a non-FunctionEntry UserData leave fnEntry
                ' as Nothing instead of ending the handler.
                fnEntry = CType(LvFuncs.Rows(LvFuncs.MouseRow).UserData, ELUtil.FunctionEntry)
            Catch ex As Exception

            End Try

            If fnEntry Is Nothing Then
                ToolTip1.Hide(LvFuncs)
                Timer1.Stop()
                Exit Sub
            End If

            If LvFuncs.MouseCol > 0 Then
                ToolTip1.Hide(LvFuncs)
                Timer1.Stop()
                Exit Sub
            End If

            Dim sName As String
            Dim sDescription As String

            sName = fnEntry.Signature
            sDescription = fnEntry.Description


            m_LastTooltipTitle = sName
            m_LastTooltipString = sDescription
            ' Only the timer shows the tooltip; moving to another cell before the tick only
            ' replaces the stored text.
            Timer1.Start()
        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Sub LvFuncs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LvFuncs.KeyDown
        Try
            ' Ctrl+Alt+Shift+H exports the function symbol table to an XML file chosen in a save
            ' dialog; a cancelled dialog writes nothing.
            If e.Alt And e.Control And e.Shift And e.KeyCode = Keys.H Then
                Dim saveDlg = New SaveFileDialog()
                saveDlg.Title = "Save Functions as XML for Help generation"
                saveDlg.Filter = "Xml Document (*.xml)|*.xml"
                saveDlg.AddExtension = True
                saveDlg.OverwritePrompt = True
                saveDlg.FileName = "RDBasic_2014.1.2.303.xml"

                If saveDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ELUtil.SymbolTableUtil.SaveFunctionsAsXML(saveDlg.FileName)
                End If

                saveDlg.Dispose()

            End If

            If e.KeyCode = Keys.F1 Then
                If LvFuncs.Rows.Selected.Count <> 1 Then Exit Sub
                Dim selectedRow As Row = LvFuncs.Rows.Selected(0)
                Dim fnEntry As ELUtil.FunctionEntry = CType(selectedRow.UserData, ELUtil.FunctionEntry)
                If fnEntry Is Nothing Then Exit Sub


            End If
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' A double-click on a row with no child nodes raises ItemDblClick with its column 0 text; on a
    ''' row with children it only toggles collapse. Only the first selected row is used.
    ''' </summary>
    Private Sub LVFuncs_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles LvFuncs.DoubleClick
        Dim iPos As Int32
        Try
            iPos = 10

            If LvFuncs.Rows.Selected.Count > 0 Then
                iPos = 20
                Dim selRow As Row = LvFuncs.Rows.Selected(0)
                If selRow.Node.Children = 0 Then
                    iPos = 30
                    RaiseEvent ItemDblClick(Me, New ItemDblClickArgs(CStr(selRow(0))))
                Else
                    selRow.Node.Collapsed = Not selRow.Node.Collapsed
                End If

            End If

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        m_ToolTipShown = True
    End Sub

    ''' <summary>
    ''' The menu's Opening event is always cancelled at the end, so the context menu never shows.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If LvFuncs.Rows.Selected.Count <> 1 Then
        Else
            Dim selectedRow As Row = LvFuncs.Rows.Selected(0)
            Dim fnEntry As ELUtil.FunctionEntry = CType(selectedRow.UserData, ELUtil.FunctionEntry)
            If fnEntry Is Nothing Then
            End If
        End If
        e.Cancel = True
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        If LvFuncs.Rows.Selected.Count <> 1 Then
            Exit Sub
        Else
            Dim selectedRow As Row = LvFuncs.Rows.Selected(0)
            Dim fnEntry As ELUtil.FunctionEntry = CType(selectedRow.UserData, ELUtil.FunctionEntry)
            If fnEntry Is Nothing Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resetting the visual style first lets the system window colour set next apply to the grid,
    ''' its normal cells and the empty area, including the empty area's border.
    ''' </summary>
    Private Sub ucFunctions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LvFuncs.ResetVisualStyle()
        LvFuncs.BackColor = SystemColors.Window

        LvFuncs.Styles.Normal.BackColor = SystemColors.Window
        LvFuncs.Styles.EmptyArea.BackColor = SystemColors.Window
        LvFuncs.Styles.EmptyArea.Border.Color = SystemColors.Window
    End Sub

End Class
