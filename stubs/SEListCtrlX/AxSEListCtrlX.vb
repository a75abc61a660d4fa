' Stand-in for the host's ActiveX list control (AxSELISTCTRLXLib.AxSEListCtrlX) that the SEER
' calculators use for their input and result lists: a WinForms grid of rows (handles from
' InsertItem) and columns (InsertColumn). Column 0 holds each row's caption; the other cells are
' edited in place, as text or, when SetItem is given a list of strings, as a drop-down list, or, of
' list format 10, as a check box (checked by state 4); a cell of state 8 is read-only. A user's
' change raises DataChanged once its edit has ended (a choice in a drop-down list or a click in a
' check box ends it), a click OnItemClicked. Only the members the calculators call are here.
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

    ''' <summary>
    ''' The text GetItem gives for a drop-down cell: its entries by index, Text(CellData) being the
    ''' chosen one, and, read as a string, the entry shown.
    ''' </summary>
    Public Class ListText
        Implements IConvertible

        Private ReadOnly mEntries() As String
        Private ReadOnly mShown As String

        Friend Sub New(ByVal Entries() As String, ByVal Shown As String)
            mEntries = Entries
            mShown = Shown
        End Sub

        ''' <summary>Index of the entry shown.</summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return Array.IndexOf(mEntries, mShown)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As String
            Get
                Return mEntries(Index)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mShown
        End Function

        Private Function Shown() As IConvertible
            Return DirectCast(ToString(), IConvertible)
        End Function

        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return TypeCode.String
        End Function
        Public Overloads Function ToString(ByVal provider As IFormatProvider) As String Implements IConvertible.ToString
            Return ToString()
        End Function
        Public Function ToBoolean(ByVal provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Shown().ToBoolean(provider)
        End Function
        Public Function ToChar(ByVal provider As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Shown().ToChar(provider)
        End Function
        Public Function ToSByte(ByVal provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Shown().ToSByte(provider)
        End Function
        Public Function ToByte(ByVal provider As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Shown().ToByte(provider)
        End Function
        Public Function ToInt16(ByVal provider As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Shown().ToInt16(provider)
        End Function
        Public Function ToUInt16(ByVal provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Shown().ToUInt16(provider)
        End Function
        Public Function ToInt32(ByVal provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Shown().ToInt32(provider)
        End Function
        Public Function ToUInt32(ByVal provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Shown().ToUInt32(provider)
        End Function
        Public Function ToInt64(ByVal provider As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Shown().ToInt64(provider)
        End Function
        Public Function ToUInt64(ByVal provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Shown().ToUInt64(provider)
        End Function
        Public Function ToSingle(ByVal provider As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Shown().ToSingle(provider)
        End Function
        Public Function ToDouble(ByVal provider As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Shown().ToDouble(provider)
        End Function
        Public Function ToDecimal(ByVal provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Shown().ToDecimal(provider)
        End Function
        Public Function ToDateTime(ByVal provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Shown().ToDateTime(provider)
        End Function
        Public Function ToType(ByVal conversionType As Type, ByVal provider As IFormatProvider) As Object Implements IConvertible.ToType
            Return Shown().ToType(conversionType, provider)
        End Function
    End Class

    Public Class AxSEListCtrlX
        Inherits UserControl
        Implements ISupportInitialize

        Private Const MaskText As Integer = 1
        Private Const MaskData As Integer = 4
        Private Const MaskState As Integer = 8
        Private Const CheckFormat As Integer = 10
        Private Const StateChecked As Integer = 4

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
        Private mEditCell As DataGridViewCell
        Private mEditText As String = ""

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
            ' A binding context of its own: the one a form makes when a drop-down cell first asks
            ' for it would end the edit that cell begins.
            mGrid.BindingContext = New BindingContext()
            AddHandler mGrid.CellValueChanged, AddressOf Grid_CellValueChanged
            AddHandler mGrid.CellBeginEdit, AddressOf Grid_CellBeginEdit
            AddHandler mGrid.CellEndEdit, AddressOf Grid_CellEndEdit
            AddHandler mGrid.EditingControlShowing, AddressOf Grid_EditingControlShowing
            AddHandler mGrid.CellContentClick, AddressOf Grid_CellContentClick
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
                If lCell Is mGrid.CurrentCell AndAlso mGrid.IsCurrentCellInEditMode Then mGrid.EndEdit()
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
                ElseIf CInt(Val(If(ListFormat, 0))) = CheckFormat Then
                    lInfo.List = Nothing
                    lInfo.ListFormat = ListFormat
                    If Not TypeOf lCell Is DataGridViewCheckBoxCell Then lCell = ReplaceCell(lCell, New DataGridViewCheckBoxCell(), lInfo)
                ElseIf (lMask And MaskText) <> 0 OrElse (TypeOf Text Is String AndAlso CStr(Text) <> "") Then
                    If Not TypeOf lCell Is DataGridViewTextBoxCell Then
                        lInfo.List = Nothing
                        lCell = MakeTextCell(lCell, lInfo)
                    End If
                    lCell.Value = ToText(Text)
                End If
                If (lMask And MaskData) <> 0 Then lInfo.Data = If(CellData, 0)
                If (lMask And MaskState) <> 0 Then lInfo.State = If(State, 0)
                If TypeOf lCell Is DataGridViewCheckBoxCell Then lCell.Value = (CLng(Val(lInfo.State)) And StateChecked) <> 0
                lCell.ReadOnly = IsReadOnly(lCell.ColumnIndex, lInfo)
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
        ' Reads a cell: State (3: a check box's state, for any other cell its data, as SetItem
        ' stored it), Text (5; a drop-down cell's ListText), its data (7: what SetItem stored as
        ' CellData, else the row's data given to InsertItem), the tool tip (9),
        ' the list format and index (11, 12) and the cell's data (13: a drop-down cell's chosen
        ' index, else the same as 7).
        '***************************************************************************
        Public Function GetItem(ByVal hItem As Object, ByVal hColumn As Object, ByVal Mask As Object, Optional ByRef State As Object = Nothing, Optional ByRef StateMask As Object = Nothing, Optional ByRef Text As Object = Nothing, Optional ByRef Image As Object = Nothing, Optional ByRef RowData As Object = Nothing, Optional ByRef ToolTip As Object = Nothing, Optional ByRef TextColor As Object = Nothing, Optional ByRef BackColor As Object = Nothing, Optional ByRef ListFormat As Object = Nothing, Optional ByRef ListIndex As Object = Nothing, Optional ByRef CellData As Object = Nothing) As Boolean
            Dim lCell As DataGridViewCell = FindCell(hItem, hColumn)
            If lCell Is Nothing Then Return False
            Dim lInfo As CellInfo = InfoOf(lCell)
            State = If(TypeOf lCell Is DataGridViewCheckBoxCell, lInfo.State, lInfo.Data)
            RowData = lInfo.Data
            ToolTip = lInfo.ToolTip
            ListFormat = lInfo.ListFormat
            If lInfo.List IsNot Nothing Then
                Dim lText As New ListText(lInfo.List, ToText(lCell.Value))
                Text = lText
                ListIndex = lText.Index
                CellData = lText.Index
            Else
                Text = ToText(lCell.Value)
                ListIndex = lInfo.ListIndex
                CellData = lInfo.Data
            End If
            Return True
        End Function

        ''' <summary>Handle of the first row, 0 when the list is empty.</summary>
        Public Function GetRootHeadPosition() As Integer
            If mGrid.Rows.Count = 0 Then Return 0
            Return CInt(mGrid.Rows(0).Tag)
        End Function

        Public Sub DeleteAllItems()
            LeaveCurrentCell()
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
            If TypeOf Cell Is DataGridViewComboBoxCell Then
                DirectCast(Cell, DataGridViewComboBoxCell).Items.Clear()
                DirectCast(Cell, DataGridViewComboBoxCell).Items.AddRange(Info.List)
                Return Cell
            End If
            Dim lCombo As New DataGridViewComboBoxCell()
            lCombo.FlatStyle = FlatStyle.Flat
            lCombo.Items.AddRange(Info.List)
            Return ReplaceCell(Cell, lCombo, Info)
        End Function

        Private Function MakeTextCell(ByVal Cell As DataGridViewCell, ByVal Info As CellInfo) As DataGridViewCell
            Return ReplaceCell(Cell, New DataGridViewTextBoxCell(), Info)
        End Function

        Private Function ReplaceCell(ByVal OldCell As DataGridViewCell, ByVal NewCell As DataGridViewCell, ByVal Info As CellInfo) As DataGridViewCell
            If OldCell Is mGrid.CurrentCell Then LeaveCurrentCell()
            Dim lRow As DataGridViewRow = OldCell.OwningRow
            Dim lIndex As Integer = OldCell.ColumnIndex
            NewCell.Tag = Info
            lRow.Cells(lIndex) = NewCell
            NewCell.ReadOnly = IsReadOnly(lIndex, Info)
            Return lRow.Cells(lIndex)
        End Function

        ''' <summary>Column 0 (the captions) and the cells of state 8 take no input.</summary>
        Private Shared Function IsReadOnly(ByVal ColumnIndex As Integer, ByVal Info As CellInfo) As Boolean
            Return ColumnIndex = 0 OrElse (CLng(Val(If(Info.State, 0))) And MaskState) <> 0
        End Function

        ''' <summary>Ends the edit in progress, keeping its text without a DataChanged, and leaves no cell current.</summary>
        Private Sub LeaveCurrentCell()
            If mGrid.CurrentCell Is Nothing Then Return
            mFilling += 1
            Try
                mGrid.EndEdit()
                mGrid.CurrentCell = Nothing
            Finally
                mFilling -= 1
            End Try
        End Sub

        ''' <summary>Runs Action once the grid has finished handling the present message.</summary>
        Private Sub Later(ByVal Action As Action)
            If IsHandleCreated Then BeginInvoke(Action) Else Action()
        End Sub

        Private Sub RaiseDataChanged(ByVal Cell As DataGridViewCell)
            If IsDisposed OrElse Cell.DataGridView IsNot mGrid OrElse Cell.RowIndex < 0 Then Return
            ' A check box the user toggled reads state 7 when now checked, 3 when now cleared.
            If TypeOf Cell Is DataGridViewCheckBoxCell Then InfoOf(Cell).State = If(CBool(Cell.Value), 7, 3)
            If mDirtyFontType = SELISTCTRLXLib.SEDDirtyFontType.SedDirtyFontItalic Then Cell.Style.Font = New Drawing.Font(mGrid.Font, Drawing.FontStyle.Italic)
            RaiseEvent DataChanged(Me, New _DSEListCtrlXEvents_DataChangedEvent(CInt(Cell.OwningRow.Tag), Cell.ColumnIndex))
        End Sub

        Private Sub Grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
            mEditCell = mGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            mEditText = ToText(mEditCell.Value)
        End Sub

        ' The grid commits an edit (CellValueChanged, also for an unchanged value) before it ends
        ' it; DataChanged follows once the grid is done, for a changed value only.
        Private Sub Grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            Dim lCell As DataGridViewCell = mEditCell
            mEditCell = Nothing
            If mFilling > 0 OrElse lCell Is Nothing OrElse ToText(lCell.Value) = mEditText Then Return
            Later(Sub() RaiseDataChanged(lCell))
        End Sub

        ' A value set in a cell that is not being edited counts at once.
        Private Sub Grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If mFilling > 0 OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim lCell As DataGridViewCell = mGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            If lCell IsNot mEditCell Then RaiseDataChanged(lCell)
        End Sub

        Private Sub Grid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
            If TypeOf e.Control Is ComboBox Then
                RemoveHandler DirectCast(e.Control, ComboBox).SelectedIndexChanged, AddressOf List_SelectedIndexChanged
                AddHandler DirectCast(e.Control, ComboBox).SelectedIndexChanged, AddressOf List_SelectedIndexChanged
            End If
        End Sub

        ' A choice in a drop-down list counts at once: it ends the edit.
        Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim lList As ComboBox = DirectCast(sender, ComboBox)
            If mEditCell Is Nothing OrElse lList IsNot mGrid.EditingControl OrElse lList.SelectedIndex < 0 OrElse ToText(lList.SelectedItem) = mEditText Then Return
            EndEditLater(mEditCell)
        End Sub

        ' A click in a check box counts at once: it ends the edit.
        Private Sub Grid_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If TypeOf mGrid.CurrentCell Is DataGridViewCheckBoxCell Then EndEditLater(mGrid.CurrentCell)
        End Sub

        ''' <summary>Ends the edit of Cell once the grid is done, if it is still the cell being edited.</summary>
        Private Sub EndEditLater(ByVal Cell As DataGridViewCell)
            Later(Sub()
                      If Cell Is mEditCell AndAlso Cell Is mGrid.CurrentCell Then mGrid.EndEdit()
                  End Sub)
        End Sub

        Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            RaiseEvent OnItemClicked(Me, New _DSEListCtrlXEvents_OnItemClickedEvent(CInt(mGrid.Rows(e.RowIndex).Tag), e.ColumnIndex))
        End Sub

    End Class

End Namespace
