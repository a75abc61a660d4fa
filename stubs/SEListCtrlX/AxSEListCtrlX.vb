' Stand-in for the host's ActiveX list control (AxSELISTCTRLXLib.AxSEListCtrlX) that the SEER
' calculators use for their input and result lists: a WinForms grid of rows (handles from
' InsertItem) and columns (InsertColumn). Column 0 holds each row's caption; the other cells are
' edited in place, as text or, when SetItem is given a list of strings, as a drop-down list. An
' edit raises DataChanged, a click OnItemClicked. Only the members the calculators call are here.
Imports System.ComponentModel

Namespace AxSELISTCTRLXLib

    Public Class _DSEListCtrlXEvents_DataChangedEvent
        Public hItem As Integer
        Public hColumn As Integer
        Public Sub New(ByVal hItem As Integer, ByVal hColumn As Integer)
            Me.hItem = hItem
            Me.hColumn = hColumn
        End Sub
    End Class

    Public Class _DSEListCtrlXEvents_OnItemClickedEvent
        Public hItem As Integer
        Public hColumn As Integer
        Public Sub New(ByVal hItem As Integer, ByVal hColumn As Integer)
            Me.hItem = hItem
            Me.hColumn = hColumn
        End Sub
    End Class

    Public Delegate Sub _DSEListCtrlXEvents_DataChangedEventHandler(ByVal sender As Object, ByVal e As _DSEListCtrlXEvents_DataChangedEvent)
    Public Delegate Sub _DSEListCtrlXEvents_OnItemClickedEventHandler(ByVal sender As Object, ByVal e As _DSEListCtrlXEvents_OnItemClickedEvent)

    Public Class AxSEListCtrlX
        Inherits UserControl
        Implements ISupportInitialize

        Private Const MaskText As Integer = 1
        Private Const MaskData As Integer = 4
        Private Const MaskState As Integer = 8

        ''' <summary>What the grid keeps per cell besides its text.</summary>
        Private Class CellInfo
            Public State As Object = 0
            Public Data As Object = 0
            Public ToolTip As String = ""
            Public ListFormat As Object = 0
            Public ListIndex As Object = 0
            Public List() As String
        End Class

        Private ReadOnly mGrid As New DataGridView()
        Private ReadOnly mRows As New Dictionary(Of Integer, DataGridViewRow)
        Private ReadOnly mRowData As New Dictionary(Of Integer, Object)
        Private mNextHandle As Integer = 1
        Private mDirtyFontType As Integer = 0
        Private mFilling As Integer = 0
        Private mSingleRowSelection As Boolean = True

        Public Event DataChanged As _DSEListCtrlXEvents_DataChangedEventHandler
        Public Event OnItemClicked As _DSEListCtrlXEvents_OnItemClickedEventHandler

        Public Sub New()
            mGrid.Dock = DockStyle.Fill
            mGrid.AllowUserToAddRows = False
            mGrid.AllowUserToDeleteRows = False
            mGrid.AllowUserToResizeRows = False
            mGrid.RowHeadersVisible = False
            mGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
            mGrid.MultiSelect = False
            mGrid.EditMode = DataGridViewEditMode.EditOnEnter
            mGrid.BackgroundColor = Drawing.SystemColors.Window
            mGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            AddHandler mGrid.CellValueChanged, AddressOf Grid_CellValueChanged
            AddHandler mGrid.CurrentCellDirtyStateChanged, AddressOf Grid_CurrentCellDirtyStateChanged
            AddHandler mGrid.CellClick, AddressOf Grid_CellClick
            AddHandler mGrid.DataError, Sub(s, e) e.ThrowException = False
            Controls.Add(mGrid)
        End Sub

        ''' <summary>The saved state of the ActiveX control; the stand-in keeps none.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState() As AxHost.State

        Public Property SingleRowSelection() As Boolean
            Get
                Return mSingleRowSelection
            End Get
            Set(ByVal value As Boolean)
                mSingleRowSelection = value
                mGrid.MultiSelect = Not value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        '***************************************************************************
        ' Adds a column at Index with its header text and width (pixels); returns
        ' the column's handle (its index), which SetItem and GetItem take.
        '***************************************************************************
        Public Function InsertColumn(ByVal Index As Object, ByVal HeaderText As Object, ByVal Format As Object, ByVal Width As Object, ByVal Param5 As Object, Optional ByVal Param6 As Object = Nothing, Optional ByVal Param7 As Object = Nothing, Optional ByVal HeaderFormat As Object = Nothing, Optional ByVal ColumnDefault As Object = Nothing) As Integer
            Dim lColumn As New DataGridViewTextBoxColumn()
            lColumn.HeaderText = CStr(If(HeaderText, ""))
            lColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            Dim lWidth As Integer = CInt(Val(If(Width, 0)))
            If lWidth > 0 Then lColumn.Width = lWidth
            Dim lIndex As Integer = Math.Max(0, Math.Min(CInt(Val(If(Index, 0))), mGrid.Columns.Count))
            mGrid.Columns.Insert(lIndex, lColumn)
            lColumn.ReadOnly = (lIndex = 0)
            Return lIndex
        End Function

        '***************************************************************************
        ' Appends a row with Text in column 0 and RowData kept for GetItem; returns
        ' the row's handle.
        '***************************************************************************
        Public Function InsertItem(ByVal hParent As Object, ByVal hInsertAfter As Object, ByVal Mask As Object, ByVal Text As Object, Optional ByVal State As Object = Nothing, Optional ByVal StateMask As Object = Nothing, Optional ByVal Image As Object = Nothing, Optional ByVal SelectedImage As Object = Nothing, Optional ByVal ToolTip As Object = Nothing, Optional ByVal TextColor As Object = Nothing, Optional ByVal BackColor As Object = Nothing, Optional ByVal ListFormat As Object = Nothing, Optional ByVal ListIndex As Object = Nothing, Optional ByVal RowData As Object = Nothing) As Integer
            If mGrid.Columns.Count = 0 Then InsertColumn(0, "", 0, 0, 0)
            mFilling += 1
            Try
                Dim lIndex As Integer = mGrid.Rows.Add()
                Dim lRow As DataGridViewRow = mGrid.Rows(lIndex)
                Dim lHandle As Integer = mNextHandle
                mNextHandle += 1
                lRow.Tag = lHandle
                mRows(lHandle) = lRow
                mRowData(lHandle) = If(RowData, 0)
                For Each lCell As DataGridViewCell In lRow.Cells
                    lCell.Tag = New CellInfo With {.Data = If(RowData, 0)}
                Next
                lRow.Cells(0).Value = ToText(Text)
                Return lHandle
            Finally
                mFilling -= 1
            End Try
        End Function

        '***************************************************************************
        ' Sets a cell: its text (mask 1, or any text given with format flags as the
        ' mask; a list of strings makes it a drop-down
        ' list showing entry ListIndex), its data (mask 4) and state (mask 8).
        '***************************************************************************
        Public Function SetItem(ByVal hItem As Object, ByVal hColumn As Object, ByVal Mask As Object, Optional ByVal State As Object = Nothing, Optional ByVal StateMask As Object = Nothing, Optional ByVal Text As Object = Nothing, Optional ByVal Image As Object = Nothing, Optional ByVal SelectedImage As Object = Nothing, Optional ByVal ToolTip As Object = Nothing, Optional ByVal TextColor As Object = Nothing, Optional ByVal BackColor As Object = Nothing, Optional ByVal ListFormat As Object = Nothing, Optional ByVal ListIndex As Object = Nothing, Optional ByVal CellData As Object = Nothing) As Boolean
            Dim lCell As DataGridViewCell = FindCell(hItem, hColumn)
            If lCell Is Nothing Then Return False
            Dim lMask As Integer = CInt(Val(If(Mask, 0)))
            Dim lInfo As CellInfo = InfoOf(lCell)
            mFilling += 1
            Try
                If TypeOf Text Is Array Then
                    Dim lList As New List(Of String)
                    For Each lEntry As Object In DirectCast(Text, Array)
                        If lEntry IsNot Nothing Then lList.Add(ToText(lEntry))
                    Next
                    lInfo.List = lList.ToArray()
                    lInfo.ListFormat = If(ListFormat, 0)
                    lInfo.ListIndex = If(ListIndex, 0)
                    lCell = MakeListCell(lCell, lInfo)
                    Dim lSelected As Integer = CInt(Val(If(ListIndex, 0)))
                    If lSelected >= 0 AndAlso lSelected < lInfo.List.Length Then
                        lCell.Value = lInfo.List(lSelected)
                    ElseIf lInfo.List.Length > 0 Then
                        lCell.Value = lInfo.List(0)
                    End If
                ElseIf (lMask And MaskText) <> 0 OrElse (TypeOf Text Is String AndAlso CStr(Text) <> "") Then
                    If lInfo.List IsNot Nothing Then
                        lInfo.List = Nothing
                        lCell = MakeTextCell(lCell, lInfo)
                    End If
                    lCell.Value = ToText(Text)
                End If
                If (lMask And MaskData) <> 0 Then lInfo.Data = If(CellData, 0)
                If (lMask And MaskState) <> 0 Then lInfo.State = If(State, 0)
                If ToolTip IsNot Nothing AndAlso CStr(ToolTip) <> "" Then
                    lInfo.ToolTip = CStr(ToolTip)
                    lCell.ToolTipText = lInfo.ToolTip
                End If
            Finally
                mFilling -= 1
            End Try
            Return True
        End Function

        '***************************************************************************
        ' Reads a cell: State (3), Text (5), the row's data (7), the tool tip (9),
        ' the list format and index (11, 12) and the cell's data (13).
        '***************************************************************************
        Public Function GetItem(ByVal hItem As Object, ByVal hColumn As Object, ByVal Mask As Object, Optional ByRef State As Object = Nothing, Optional ByRef StateMask As Object = Nothing, Optional ByRef Text As Object = Nothing, Optional ByRef Image As Object = Nothing, Optional ByRef RowData As Object = Nothing, Optional ByRef ToolTip As Object = Nothing, Optional ByRef TextColor As Object = Nothing, Optional ByRef BackColor As Object = Nothing, Optional ByRef ListFormat As Object = Nothing, Optional ByRef ListIndex As Object = Nothing, Optional ByRef CellData As Object = Nothing) As Boolean
            Dim lCell As DataGridViewCell = FindCell(hItem, hColumn)
            If lCell Is Nothing Then Return False
            Dim lInfo As CellInfo = InfoOf(lCell)
            State = lInfo.State
            Text = ToText(lCell.Value)
            RowData = mRowData(CInt(Val(hItem)))
            ToolTip = lInfo.ToolTip
            ListFormat = lInfo.ListFormat
            If lInfo.List IsNot Nothing Then
                ListIndex = Array.IndexOf(lInfo.List, CStr(Text))
            Else
                ListIndex = lInfo.ListIndex
            End If
            CellData = lInfo.Data
            Return True
        End Function

        ''' <summary>Handle of the first row, 0 when the list is empty.</summary>
        Public Function GetRootHeadPosition() As Integer
            If mGrid.Rows.Count = 0 Then Return 0
            Return CInt(mGrid.Rows(0).Tag)
        End Function

        Public Sub DeleteAllItems()
            mFilling += 1
            Try
                mGrid.Rows.Clear()
                mRows.Clear()
                mRowData.Clear()
            Finally
                mFilling -= 1
            End Try
        End Sub

        Public Sub DeleteAllColumns()
            DeleteAllItems()
            mGrid.Columns.Clear()
        End Sub

        Public Sub BestFitAllColumns()
            If mGrid.Columns.Count > 0 Then mGrid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        ''' <summary>Font style (1 italic) of the cells the user changes.</summary>
        Public Sub SetDirtyCellFontType(ByVal FontType As Object)
            mDirtyFontType = CInt(Val(If(FontType, 0)))
        End Sub

        Private Function FindCell(ByVal hItem As Object, ByVal hColumn As Object) As DataGridViewCell
            Dim lRow As DataGridViewRow = Nothing
            If hItem Is Nothing OrElse Not mRows.TryGetValue(CInt(Val(hItem)), lRow) Then Return Nothing
            Dim lColumn As Integer = CInt(Val(If(hColumn, 0)))
            If lColumn < 0 OrElse lColumn >= lRow.Cells.Count Then Return Nothing
            Return lRow.Cells(lColumn)
        End Function

        Private Shared Function InfoOf(ByVal Cell As DataGridViewCell) As CellInfo
            If TypeOf Cell.Tag Is CellInfo Then Return DirectCast(Cell.Tag, CellInfo)
            Dim lInfo As New CellInfo()
            Cell.Tag = lInfo
            Return lInfo
        End Function

        Private Shared Function ToText(ByVal Value As Object) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
            Return CStr(Value)
        End Function

        Private Function MakeListCell(ByVal Cell As DataGridViewCell, ByVal Info As CellInfo) As DataGridViewCell
            Dim lCombo As New DataGridViewComboBoxCell()
            lCombo.FlatStyle = FlatStyle.Flat
            lCombo.Items.AddRange(Info.List)
            Return ReplaceCell(Cell, lCombo, Info)
        End Function

        Private Function MakeTextCell(ByVal Cell As DataGridViewCell, ByVal Info As CellInfo) As DataGridViewCell
            Return ReplaceCell(Cell, New DataGridViewTextBoxCell(), Info)
        End Function

        Private Function ReplaceCell(ByVal OldCell As DataGridViewCell, ByVal NewCell As DataGridViewCell, ByVal Info As CellInfo) As DataGridViewCell
            Dim lRow As DataGridViewRow = OldCell.OwningRow
            Dim lIndex As Integer = OldCell.ColumnIndex
            NewCell.Tag = Info
            lRow.Cells(lIndex) = NewCell
            NewCell.ReadOnly = (lIndex = 0)
            Return lRow.Cells(lIndex)
        End Function

        Private Sub Grid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' A choice in a drop-down list counts at once, not when the cell is left.
            If mGrid.IsCurrentCellDirty AndAlso TypeOf mGrid.CurrentCell Is DataGridViewComboBoxCell Then
                mGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End Sub

        Private Sub Grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If mFilling > 0 OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim lRow As DataGridViewRow = mGrid.Rows(e.RowIndex)
            If mDirtyFontType = 1 Then
                lRow.Cells(e.ColumnIndex).Style.Font = New Drawing.Font(mGrid.Font, Drawing.FontStyle.Italic)
            End If
            RaiseEvent DataChanged(Me, New _DSEListCtrlXEvents_DataChangedEvent(CInt(lRow.Tag), e.ColumnIndex))
        End Sub

        Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            RaiseEvent OnItemClicked(Me, New _DSEListCtrlXEvents_OnItemClickedEvent(CInt(mGrid.Rows(e.RowIndex).Tag), e.ColumnIndex))
        End Sub

    End Class

End Namespace
