Imports System.ComponentModel
Imports System.Text
Imports System.Collections.Specialized
Imports C1.Win.C1FlexGrid
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports GardeFen.Configurator.RDBusinessLogic
Imports GardeFen.Configurator.RDFoundationModel

Imports GardeFen.VisualBasic.Utility
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports System.Xml
Imports System.Collections.Generic


Partial Public Class ucVars

#Region " Members "

    ''' <summary>
    ''' Captions and widths are indexed by the ColumnsForVars values, so these arrays must keep the
    ''' same order as that enum; InitListViewVars reads them and InitLanguage later overwrites the
    ''' captions with localized text.
    ''' </summary>
    Private ReadOnly ColumnNamesForVars() As String = {"Name", "Value", "Type", "Description"}
    Private ReadOnly ColumnWidthForVars() As Integer = {200, 200, 100, 300}

    ''' <summary>
    ''' Same pairing for the values grid: index 0 is the name column and index 1 the description,
    ''' matching ColumnsForValues.
    ''' </summary>
    Private ReadOnly ColumnNamesForValues() As String = {"Name", "Description"}
    Private ReadOnly ColumnWidthForValues() As Integer = {100, 150}

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Delegate types used to run grid work on the grid's own thread through Invoke or BeginInvoke;
    ''' AddVarItemToLV and RemoveVarItemToLV throw when called off that thread, so UpdateVarWatcher
    ''' wraps them in these delegates.
    ''' </summary>
    Private Delegate Sub _delegateClearVars()
    Private Delegate Sub _delegateClearValues()
    Private Delegate Sub AddVarItemToLVDelegate(ByVal oFMVar As FMVar)
    Private Delegate Sub RemoveVarItemToLVDelegate(ByVal oFMVar As FMVar)
    ''' <summary>
    ''' Returns Boolean so that Invoke can carry back whether a value changed; UpdateVarWatcher
    ''' converts the boxed result with CSafeBool.
    ''' </summary>
    Private Delegate Function UpdateVarItemToLVDelegate(ByVal oFMVar As FMVar) As Boolean

#End Region

#Region " Class VariableItem "

    ''' <summary>
    ''' Drag payload built by DoStartDragOnVars: Name is the row's own name cell, CompleteText the
    ''' full path from GetCompleteVarText, Type the row's type-name UserData, and Description is
    ''' always passed as an empty string there.
    ''' </summary>
    Public Class VariableItem

        Readonly m_CompleteText As String
        Readonly m_Description As String
        Readonly m_Name As String
        Readonly m_Type As String

        Public Sub New(ByVal sName As String, ByVal sCompleteText As String, ByVal sType As String, ByVal sDescription As String)
            m_Name = sName
            m_CompleteText = sCompleteText
            m_Type = sType
            m_Description = sDescription
        End Sub

#Region " Properties "

        Public ReadOnly Property Name() As String
            Get
                Return (m_Name)
            End Get
        End Property

        Public ReadOnly Property CompleteText() As String
            Get
                Return (m_CompleteText)
            End Get
        End Property

        Public ReadOnly Property Type() As String
            Get
                Return (m_Type)
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return (m_Description)
            End Get
        End Property

#End Region

    End Class

#End Region

#Region " Class VariableValueItem "

    ''' <summary>
    ''' Drag payload built by DoStartDragOnValues from a row of the values grid: Value is the row's
    ''' name cell and Description its second cell.
    ''' </summary>
    Public Class VariableValueItem

        Readonly m_Description As String
        Readonly m_Value As String

        Public Sub New(ByVal sValue As String, ByVal sDescription As String)
            m_Value = sValue
            m_Description = sDescription
        End Sub

#Region " Properties "

        Public ReadOnly Property Value() As String
            Get
                Return (m_Value)
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return (m_Description)
            End Get
        End Property

#End Region

    End Class

#End Region

#Region " Class ItemDblClickArgs "

    ''' <summary>
    ''' Carries the text raised by ItemDblClick: either a full variable path from the variables grid
    ''' or the name cell of a values row.
    ''' </summary>
    Public Class ItemDblClickArgs

        Readonly m_Text As String

        Public Sub New(ByVal sText As String)
            m_Text = sText
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return (m_Text)
            End Get
        End Property

    End Class

#End Region

#Region " Class ItemClickArgs "

    ''' <summary>
    ''' Carries the grid row the user clicked; LvVars_Click raises it only for non-group rows of the
    ''' variables grid.
    ''' </summary>
    Public Class ItemClickArgs

        Readonly m_Item As Row

        Public Sub New(ByVal ItemEx As Row)
            m_Item = ItemEx
        End Sub

#Region " Properties "

        Public ReadOnly Property ItemSelected() As Row
            Get
                Return (m_Item)
            End Get
        End Property

#End Region

    End Class

#End Region

#Region " Enum ColumnsForVars "

    ''' <summary>
    ''' Column positions in LvVars; eVarName is also the tree column. Much of the code reads the
    ''' name cell as Item(0) and the value cell as Item(1) directly, so reordering these members
    ''' breaks those reads as well as the width and caption arrays.
    ''' </summary>
    Private Enum ColumnsForVars
        eVarName
        eVarValue
        eTypeName
        eTypeDescription
    End Enum

#End Region

#Region " Enum ColumnsForValues "

    ''' <summary>
    ''' Column positions in LvValues, used to index ColumnNamesForValues, ColumnWidthForValues and
    ''' the cells written by AddValuesToLvValues.
    ''' </summary>
    Private Enum ColumnsForValues
        eName
        eDescription
    End Enum

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised by OnVarValueChanged after a Change Value edit has been assigned in the runtime
    ''' environment, with the full variable path and the text the user entered.
    ''' </summary>
    Public Event VarValueChanged(ByVal sVarName As String, ByVal sVarValue As String)
    Public Shadows Event ItemDblClick(ByVal sender As Object, ByVal e As ItemDblClickArgs)
    Public Event ItemClick(ByVal sender As Object, ByVal e As ItemClickArgs)

    ''' <summary>
    ''' Public helpers that raise the control's events; mnuCtxChangeValue_Click goes through
    ''' OnVarValueChanged, while the grid click handlers raise their events directly.
    ''' </summary>
    Public Sub OnVarValueChanged(ByVal sVarName As String, ByVal sVarValue As String)
        RaiseEvent VarValueChanged(sVarName, sVarValue)
    End Sub

    Public Sub OnItemDblClick(ByVal e As ItemDblClickArgs)
        RaiseEvent ItemDblClick(Me, e)
    End Sub

    Public Sub OnItemClick(ByVal e As ItemClickArgs)
        RaiseEvent ItemClick(Me, e)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Variables currently shown, keyed by name; Init and InitForVarWatcher create it with a
    ''' case-insensitive comparer. It is Nothing until one of them runs, so UpdateVarWatcher,
    ''' ResetVarWatcher and RefreshAll all need one of them called first.
    ''' </summary>
    Private m_VarList As Dictionary(Of String, FMVar)
    ''' <summary>
    ''' Semantic environment used for type and field lookups when rows are built and when paths are
    ''' resolved for the context-menu actions.
    ''' </summary>
    Private m_SemEnv As FMSemanticEnv
    ''' <summary>
    ''' Runtime environment that supplies and receives values; it is assigned only in
    ''' InitForVarWatcher, so value refreshes and every read or write action need watcher
    ''' initialization first.
    ''' </summary>
    Private m_RunEnv As FMRuntimeEnv
    ''' <summary>
    ''' True after InitForVarWatcher: lists are then labelled "LIST" and filled with element rows
    ''' from runtime values instead of a "[#]" schema child, and tooltips, collapse handling and
    ''' Root Here become active.
    ''' </summary>
    Private m_VarWatcherMode As Boolean
    ''' <summary>
    ''' Set while AddVarItemToLV builds rows so the collapse handlers ignore the Collapsed and
    ''' Expanded changes made during construction.
    ''' </summary>
    Private m_LockEvents As Boolean
    ''' <summary>
    ''' Group rows keyed by "K" followed by the group name, so each group gets a single row that
    ''' later variables of the same group attach to.
    ''' </summary>
    Private m_GroupTable As Dictionary(Of String, Row)
    ''' <summary>
    ''' Top-level row of each variable, keyed by variable name; UpdateVarValue,
    ''' RefreshVariableByName and RemoveVarItemToLV find rows only through this table, so a variable
    ''' missing here is skipped.
    ''' </summary>
    Private m_VarTable As Dictionary(Of String, Row)
    ''' <summary>
    ''' While True, UpdateVarWatcher ignores every variable whose name is not in m_RootedVars, both
    ''' when adding rows and when refreshing values.
    ''' </summary>
    Private m_RootHereMode As Boolean

    ''' <summary>
    ''' Copy of m_VarList taken when a root is made; unrooting, and RefreshAll while rooted,
    ''' rebuild from it.
    ''' </summary>
    Private ReadOnly m_CachedVars As New List(Of FMVar)
    ''' <summary>
    ''' Names of the variables kept by the current root, filled by MakeWatcherRootHere and read by
    ''' UpdateVarWatcher while m_RootHereMode is True.
    ''' </summary>
    Private ReadOnly m_RootedVars As New List(Of String)

#End Region

#Region " Constants "

    ''' <summary>
    ''' Text of the placeholder child that PopulateVarItem adds under a list outside watcher mode;
    ''' it matches the bracket pattern in GetCompleteVarText, so its path ends like "Items[#]".
    ''' </summary>
    Private Const IndexOfOperator As String = "[#]"
    ''' <summary>
    ''' UserData of group rows; handlers compare UserData with it to skip groups,
    ''' AddValuesToLvValues leaves the values grid empty for it, and MakeWatcherRootHere uses it to
    ''' recognise a group root.
    ''' </summary>
    Private Const GroupTag As String = "$GROUP$"
    ''' <summary>
    ''' First element of the three-item UserData array placed on a nested list row whose elements
    ''' are deferred until LvVars_BeforeCollapse builds them.
    ''' </summary>
    Private Const ToExpandTag As String = "$TOEXPAND$"
    ''' <summary>
    ''' Default number of list elements shown per list; it also caps the number of bubble-sort
    ''' passes in DoSortOnVars.
    ''' </summary>
    Private Const MAX_LIST_COUNT_DEF As Integer = 1000
    ''' <summary>
    ''' Depth limit for PopulateVarItem and UpdateItemValue: levels 0 to 10 are processed and deeper
    ''' levels return at once, which bounds the recursion for nested or self-referencing types.
    ''' </summary>
    Private ReadOnly MAX_RECURSE_LEVEL As Integer = 10
#End Region

#Region " Members "

    ''' <summary>
    ''' Row last pressed in either grid; the context menu, drag start and every input and output
    ''' action act on it, and it is set to Nothing when the press lands on the header or outside the
    ''' rows.
    ''' </summary>
    Private m_contextItem As Row
    ''' <summary>
    ''' Current per-list display limit used by UpdateItemValue; mnuCtxArrayViewLimit_Click changes
    ''' it at run time.
    ''' </summary>
    Private Property MAX_LIST_COUNT As Integer = MAX_LIST_COUNT_DEF

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Builds the columns of both grids before anything reads them, then caches the icons that row
    ''' builders use.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Columns must exist before InitLanguage or any row builder runs, since they index columns
        ' by the enum values.
        InitListViewVars()
        InitListViewValues()

        ' Each icon is taken from the shared image list once; row builders then index this
        ' dictionary by key, so any key they use must be added here or the lookup throws.
        m_CachedIcons = New Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.GROUP_PARAMETER_DEFS, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.GROUP_PARAMETER_DEFS)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.GROUP_WITH_CONDITIONS, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.GROUP_WITH_CONDITIONS)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.FUNCSET, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.FUNCSET)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.GROUP_VAR, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.GROUP_VAR)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.VALUE_INPUT, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.VALUE_INPUT)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.PAR_DEF, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.PAR_DEF)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.NODE_COND, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.NODE_COND)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.FUNCITEM, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.FUNCITEM)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.EXPRESSION, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.EXPRESSION)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.VAR, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.VAR)))
        m_CachedIcons.Add(E_ELEMENT_IMGKEY.TYPE_FIELD, RDImageListManager.GetImageList.Images(RDImageListManager.GetImageIndex(E_ELEMENT_IMGKEY.TYPE_FIELD)))

        'dimension row at declared min height
        LvVars.AutoSizeRows()
        LvValues.AutoSizeRows()
    End Sub

#End Region

#Region " Language Management "

    ''' <summary>
    ''' Replaces the captions set by the Init methods with looked-up text, passing the English
    ''' caption as the second argument of each lookup; called from Init.
    ''' </summary>
    Private Sub InitLanguage()
        LvVars.Cols(ColumnsForVars.eVarName).Caption = LanguageContext.LNG("cmn_name", "Name")
        LvVars.Cols(ColumnsForVars.eVarValue).Caption = LanguageContext.LNG("cmn_value", "Value")
        LvVars.Cols(ColumnsForVars.eTypeName).Caption = LanguageContext.LNG("cmn_type", "Type")
        LvVars.Cols(ColumnsForVars.eTypeDescription).Caption = LanguageContext.LNG("cmn_description", "Description")

        LvValues.Cols(ColumnsForValues.eName).Caption = LanguageContext.LNG("cmn_name", "Name")
        LvValues.Cols(ColumnsForValues.eDescription).Caption = LanguageContext.LNG("cmn_description", "Description")
    End Sub

#End Region

#Region " Init "

    ''' <summary>
    ''' Sets up the variables grid as a read-only tree list with row dragging, list-box selection
    ''' and single-column sorting, then adds its four columns.
    ''' </summary>
    Private Sub InitListViewVars()
        ' BorderStyle is assigned twice; the later assignment, None, is the one that remains.
        LvVars.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        LvVars.FocusRect = FocusRectEnum.None
        LvVars.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        LvVars.AllowDragging = AllowDraggingEnum.Rows
        LvVars.AllowEditing = False
        LvVars.AllowAddNew = False
        LvVars.AllowDelete = False
        LvVars.AllowMerging = AllowMergingEnum.None
        LvVars.AllowSorting = AllowSortingEnum.SingleColumn
        LvVars.AutoResize = False
        LvVars.AutoClipboard = True
        LvVars.AutoSearch = AutoSearchEnum.None
        LvVars.SelectionMode = SelectionModeEnum.ListBox
        LvVars.DrawMode = DrawModeEnum.Normal

        ' The added columns are then addressed through ColumnsForVars, taking caption and width
        ' from the parallel arrays.
        LvVars.Cols.Add(4)
        Dim FirstColumn As Column = LvVars.Cols(ColumnsForVars.eVarName)
        FirstColumn.Caption = ColumnNamesForVars(ColumnsForVars.eVarName)
        FirstColumn.Width = ColumnWidthForVars(ColumnsForVars.eVarName)
        FirstColumn.TextAlign = TextAlignEnum.LeftCenter
        FirstColumn.AllowSorting = True

        FirstColumn = LvVars.Cols(ColumnsForVars.eVarValue)
        FirstColumn.Caption = ColumnNamesForVars(ColumnsForVars.eVarValue)
        FirstColumn.Width = ColumnWidthForVars(ColumnsForVars.eVarValue)
        FirstColumn.TextAlign = TextAlignEnum.LeftCenter

        FirstColumn = LvVars.Cols(ColumnsForVars.eTypeName)
        FirstColumn.Caption = ColumnNamesForVars(ColumnsForVars.eTypeName)
        FirstColumn.Width = ColumnWidthForVars(ColumnsForVars.eTypeName)
        FirstColumn.TextAlign = TextAlignEnum.LeftCenter

        FirstColumn = LvVars.Cols(ColumnsForVars.eTypeDescription)
        FirstColumn.Caption = ColumnNamesForVars(ColumnsForVars.eTypeDescription)
        FirstColumn.Width = ColumnWidthForVars(ColumnsForVars.eTypeDescription)
        FirstColumn.TextAlign = TextAlignEnum.LeftCenter

        ' ExtendLastCol stretches the description column over the remaining width.
        LvVars.ExtendLastCol = True

        ' Tree lines and expand symbols are drawn in the name column, so the nesting of groups,
        ' variables, fields and elements shows there.
        LvVars.Tree.Column = ColumnsForVars.eVarName
        LvVars.Tree.Style = TreeStyleFlags.Lines Or TreeStyleFlags.Symbols Or TreeStyleFlags.Leaf
    End Sub

    ''' <summary>
    ''' Same setup for the values grid, with two columns and no tree.
    ''' </summary>
    Private Sub InitListViewValues()
        LvValues.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        LvValues.FocusRect = FocusRectEnum.None
        LvValues.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        LvValues.AllowDragging = AllowDraggingEnum.Rows
        LvValues.AllowEditing = False
        LvValues.AllowAddNew = False
        LvValues.AllowDelete = False
        LvValues.AllowMerging = AllowMergingEnum.None
        LvValues.AllowSorting = AllowSortingEnum.SingleColumn
        LvValues.AutoResize = False
        LvValues.AutoClipboard = True
        LvValues.AutoSearch = AutoSearchEnum.None
        LvValues.SelectionMode = SelectionModeEnum.ListBox
        LvValues.DrawMode = DrawModeEnum.Normal

        LvValues.Cols.Add(2)
        Dim FirstColumn As Column = LvValues.Cols(ColumnsForValues.eName)
        FirstColumn.Caption = ColumnNamesForValues(ColumnsForValues.eName)
        FirstColumn.Width = ColumnWidthForValues(ColumnsForValues.eName)
        FirstColumn.TextAlign = TextAlignEnum.LeftCenter
        FirstColumn.AllowSorting = True

        FirstColumn = LvValues.Cols(ColumnsForValues.eDescription)
        FirstColumn.Caption = ColumnNamesForValues(ColumnsForValues.eDescription)
        FirstColumn.Width = ColumnWidthForValues(ColumnsForValues.eDescription)
        FirstColumn.TextAlign = TextAlignEnum.LeftCenter

        LvValues.ExtendLastCol = True
    End Sub


    ''' <summary>
    ''' Initialization for browsing declared variables: resets both modes, localizes captions, hides
    ''' the value column, stores the variable list and semantic environment, and builds one row per
    ''' variable. Returns True on success; errors go to ErrHandlerRaise and False is returned if
    ''' control comes back here.
    ''' </summary>
    Public Function Init(ByVal oVarList As List(Of FMVar), ByVal semEnv As FMSemanticEnv, ByVal autosizeColumn As Boolean) As Boolean

        Dim step_ As Integer
        Try
            ' Both modes are reset so a control used before in watcher mode builds the schema tree
            ' again, with "[#]" list placeholders instead of runtime element rows.
            m_RootHereMode = False
            m_VarWatcherMode = False

            step_ = 10
            InitLanguage()
            step_ = 20

            'default hide Value column
            Me.LvVars.Cols(ColumnsForVars.eVarValue).Visible = False

            step_ = 25
            ' Duplicate names are dropped case-insensitively, keeping the first: "Total" followed
            ' by "TOTAL" in oVarList gives one entry, the first one.
            m_VarList = New Dictionary(Of String, FMVar)(StringComparer.OrdinalIgnoreCase)
            step_ = 30
            For Each oVar As FMVar In oVarList
                If (Not m_VarList.ContainsKey(oVar.Name)) Then
                    step_ = 35
                    m_VarList.Add(oVar.Name, oVar)
                End If
            Next


            step_ = 40
            m_SemEnv = semEnv
            ' These two tables use the default case-sensitive comparer, unlike the ones created by
            ' InitForVarWatcher and ResetVarWatcher.
            m_GroupTable = New Dictionary(Of String, Row)
            m_VarTable = New Dictionary(Of String, Row)
            step_ = 50
            ' Builds the rows from m_VarList, so the order on screen follows the dictionary's
            ' enumeration of the de-duplicated list.
            AddItemToLVVars(autosizeColumn)
            step_ = 60
            LvVars.AutoSizeRows()          '71016 tentativo di auto risize dopo aver caricato i dati

            Return (True)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return (False)
    End Function

    ''' <summary>
    ''' Watcher refresh: adds rows for variables not yet shown, rebuilds FuncItem rows, then updates
    ''' every shown value from the runtime environment. Returns True when any cell received a new
    ''' non-empty value. Needs InitForVarWatcher first for m_VarList and m_RunEnv.
    ''' </summary>
    Public Function UpdateVarWatcher(ByVal varList As ArrayList) As Boolean
        ' An empty list changes nothing and returns False, so ResetVarWatcher with an empty list
        ' leaves the grid cleared.
        If (varList.Count = 0) Then
            Return False
        End If

        Dim fullycleared As Boolean
        Dim valuesChanged As Boolean
        Dim step_ As Integer

        Try
            step_ = 10
            ' A grid holding only its header row means this pass fills it from scratch, which the
            ' Finally block uses to decide on column sizing.
            If (LvVars.Rows.Count <= 1) Then
                fullycleared = True
            End If

            ' DoEvents lets pending messages run before the wait cursor is shown and drawing is
            ' suspended.
            Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor

            step_ = 20
            ' Redraw, layout and BeginInit stay suspended across both loops; the Finally block
            ' restores them even when a step throws.
            LvVars.Redraw = False
            LvVars.SuspendLayout()

            LvVars.BeginInit()

            step_ = 30
            For Each oVar As FMVar In varList
                ' FuncSet variables are never shown, neither added here nor refreshed below.
                If (oVar.Role = FMVar.E_VAR_ROLE.FuncSet) Then
                    Continue For
                End If

                ' In root mode only the rooted names pass; everything else in varList is ignored.
                If (m_RootHereMode AndAlso Not (m_RootedVars.Contains(oVar.Name))) Then
                    Continue For
                End If

                ' A FuncItem already shown is removed from the grid and from m_VarList, so the
                ' check below adds it again with rows built from its current definition.
                If (oVar.Role = FMVar.E_VAR_ROLE.FuncItem) Then
                    If (m_VarList.ContainsKey(oVar.Name)) Then
                        step_ = 35
                        ' Row changes must run on the grid's thread, since the called methods
                        ' throw when InvokeRequired is True.
                        If (LvVars.InvokeRequired) Then
                            Dim oItem1 As New RemoveVarItemToLVDelegate(AddressOf RemoveVarItemToLV)
                            LvVars.Invoke(oItem1, oVar)
                        Else
                            step_ = 36
                            RemoveVarItemToLV(oVar)
                        End If
                        m_VarList.Remove(oVar.Name)
                    End If
                End If

                ' New names, including a FuncItem just removed, are added to m_VarList and get
                ' rows; names already present keep their existing rows.
                If (Not (m_VarList.ContainsKey(oVar.Name))) Then
                    step_ = 40
                    m_VarList.Add(oVar.Name, oVar)
                    If (LvVars.InvokeRequired) Then
                        step_ = 50
                        Dim oItem As New AddVarItemToLVDelegate(AddressOf AddVarItemToLV)
                        LvVars.Invoke(oItem, oVar)
                    Else
                        step_ = 51
                        AddVarItemToLV(oVar)
                    End If
                End If
            Next

            step_ = 60
            ' Second pass over every kept variable, not only those in varList, so all shown values
            ' are refreshed on each call.
            For Each aVar As FMVar In m_VarList.Values
                If (Not aVar.Role = FMVar.E_VAR_ROLE.FuncSet) Then
                    step_ = 70

                    If (m_RootHereMode) Then
                        If (Not m_RootedVars.Contains(aVar.Name)) Then
                            Continue For
                        End If
                    End If

                    If (LvVars.InvokeRequired) Then
                        step_ = 75
                        Dim oItem As New UpdateVarItemToLVDelegate(AddressOf UpdateVarValue)
                        Dim oResult As Object = LvVars.Invoke(oItem, aVar)
                        ' Invoke returns the Boolean from UpdateVarValue boxed as Object.
                        If (VBNetUtility.CSafeBool(oResult)) Then
                            valuesChanged = True
                        End If
                    Else
                        step_ = 80
                        If (UpdateVarValue(aVar)) Then
                            valuesChanged = True
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        Finally
            ' Column sizing runs only when the grid started empty, so a user's column widths
            ' survive later refreshes.
            If (fullycleared) Then
                SetCommonColumnSize(True)
            End If
            LvVars.EndInit()
            LvVars.ResumeLayout()
            LvVars.Redraw = True
            LvVars.AutoSizeRows()         '71016 tentativo di auto risize dopo aver caricato i dati
            Me.Cursor = Cursors.Default
        End Try

        Return valuesChanged
    End Function

    ''' <summary>
    ''' Refreshes the top-level row of one variable: starts from the declared type and, for a
    ''' variant value, switches to the runtime type of the wrapped value, then hands row, type and
    ''' value to UpdateItemValue at level 0. Returns False when the variable has no row.
    ''' </summary>
    Private Function UpdateVarValue(ByVal [var] As FMVar) As Boolean
        Dim step_ As Integer
        Try
            If Not (m_VarTable.ContainsKey([var].Name)) Then
                Return False
            End If

            step_ = 10
            Dim lvItem As Row = m_VarTable([var].Name)

            ' From variable name, we get its type name 
            step_ = 20
            Dim itemType As FMType = m_SemEnv.LookupType([var].TypeName)

            step_ = 30
            Dim itemValue As FMValue = m_RunEnv.GetVar([var].Name)
            ' Example: a variable declared as variant that holds a list is unwrapped, and the
            ' list's runtime type name is looked up; if the semantic environment does not know it,
            ' a type is built from the value so the list can still be shown.
            If (itemValue IsNot Nothing AndAlso itemValue.IsVariant) Then
                step_ = 40
                itemValue = itemValue.Base.GetVariant
                step_ = 50
                itemType = m_SemEnv.LookupType(itemValue.TypeName)
                If (itemType Is Nothing) Then
                    ' in case of variant runtime types, search for the type reference in semenv is likely to fail
                    ' in that case we create a psedo type reflecting the actual variant runtime type
                    step_ = 60
                    itemType = FMType.NewTypeFromValueTemplate(itemValue)
                End If
            End If

            step_ = 70
            Return (UpdateItemValue(lvItem, itemType, itemValue, 0))
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "VAR=" & [var].Name)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Like UpdateVarValue, but always takes the type from the runtime value's type name, which can
    ''' differ from the declared one, and returns False when the value is missing or its type is
    ''' unknown. Used after a snapshot load.
    ''' </summary>
    Private Function RefreshVariableByName(varName As String) As Boolean
        If Not (m_VarTable.ContainsKey(varName)) Then
            Return False
        End If

        Dim lvItem As Row = m_VarTable(varName)

        Dim itemValue As FMValue = m_RunEnv.GetVar(varName)
        If (itemValue Is Nothing) Then
            Return False
        End If

        ' From item value (can be a variant value), we get the runtime type name
        ' Note that runtime type name can be different from the variable type name
        Dim itemType As FMType = m_SemEnv.LookupType(itemValue.TypeName)
        If (itemType Is Nothing) Then
            Return False
        End If

        Return UpdateItemValue(lvItem, itemType, itemValue, 0)
    End Function

    ' I have an ListviewItem and its type, I extract contained items from value.
    '
    Private Function UpdateItemValue(ByVal lvItem As Row, ByVal itemType As FMType, ByVal itemValue As FMValue, ByVal Level As Integer) As Boolean
        ' Recursive core of value display. Base values and generic lists or structures are
        ' formatted as text and written through UpdateListviewItem; structures recurse into their
        ' field rows and lists into element rows, which are added or trimmed to match the value.
        ' Returns True when any cell under lvItem received a new non-empty value.
        If lvItem Is Nothing Then
            Return (False)
        End If

        If (itemType Is Nothing) Then
            Return (False)
        End If

        If (itemValue Is Nothing) Then
            Return False
        End If

        ' Saves the row's collapsed state to restore in Finally, so a refresh does not open or
        ' close nodes; a row with no children counts as collapsed, so rows that gain children here
        ' end up collapsed.
        Dim expanded As Boolean = True
        If (lvItem.Node.Children > 0) Then
            expanded = lvItem.Node.Collapsed
        End If

        ' Checked after the state is read and before anything changes; deeper levels return False
        ' and leave the row as it is.
        If (Level > MAX_RECURSE_LEVEL) Then
            Return (False)
        End If

        Dim step_ As Integer
        Dim emptyValue As Boolean
        Try
            step_ = 10
            Select Case itemType.subType
                ' Base types go on to the text formatting after the Select.
                Case TypeRD.E_SUBTYPE.BaseType
                    ' nothing to do, flow below

                Case TypeRD.E_SUBTYPE.StructureType
                    ' For each field, finds the child row whose name matches, braces stripped. If
                    ' none matches, PopulateVarItem rebuilds all field rows from the type and the
                    ' search runs once more; a field still missing is skipped. Only the field rows
                    ' get values here, not the structure row's own value cell.
                    Dim AnyChanged As Boolean
                    Dim fields As FMField() = m_SemEnv.LookupFields(itemType.Name)
                    ' A generic structure with no declared fields is shown as one text value
                    ' instead.
                    If (fields.Count = 0) Then
                        If itemType.isGenericStructure Then
                            Exit Select
                        End If
                    End If

                    step_ = 30
                    For Each x As FMField In fields
                        Dim firstLoopPassed As Boolean = False
                        Dim Done As Boolean
                        While True
                            Done = False
                            Dim xx As Node = lvItem.Node.GetNode(NodeTypeEnum.FirstChild)
                            Do While xx IsNot Nothing
                                Dim sTit As String = DirectCast(xx.Row(0), String)
                                ' Field names holding illegal characters are displayed as "{name}"
                                ' by PopulateVarItem; stripping the braces lets them match the
                                ' declared field name.
                                If (sTit.StartsWith("{")) Then
                                    sTit = sTit.Replace("{", "").Replace("}", "")
                                End If
                                If (sTit = x.Name) Then
                                    Dim xtype As FMType = m_SemEnv.LookupType(x.TypeName)
                                    Done = True
                                    step_ = 50
                                    If (xtype IsNot Nothing) Then
                                        step_ = 60
                                        If (UpdateItemValue(xx.Row, xtype, itemValue.Structure.FieldValue(x.Name), Level + 1)) Then
                                            AnyChanged = True
                                        End If
                                    End If
                                    Exit Do
                                End If
                                step_ = 70
                                xx = xx.GetNode(NodeTypeEnum.NextSibling)
                            Loop

                            If (Done) Then
                                Exit While
                            End If

                            step_ = 80
                            If (firstLoopPassed) Then
                                Exit While
                            End If

                            step_ = 90
                            ' PopulateVarItem removes all children before re-adding field rows;
                            ' firstLoopPassed allows only one rebuild per field so an absent field
                            ' cannot loop forever.
                            PopulateVarItem(lvItem, itemType, Level + 1)
                            firstLoopPassed = True
                        End While
                    Next

                    Return AnyChanged

                ' A generic list has no element type to build rows from, so it is shown as one
                ' text value.
                Case TypeRD.E_SUBTYPE.ListType
                    If (itemType.isGenericList) Then
                        Exit Select
                    End If

                    step_ = 100
                    'if *is* generic list, no inner type info available, must derive info from generic contents (if available)
                    Dim oElementTypeFromSemEnv As FMType = m_SemEnv.LookupType(itemValue.List.ItemListTypeName)
                    If (oElementTypeFromSemEnv Is Nothing) Then
                        step_ = 105
                        Dim oListElementValue As FMValue
                        If (itemValue.List.Count > 0) Then
                            oListElementValue = itemValue.List.Item(0)
                            oElementTypeFromSemEnv = m_SemEnv.LookupType(oListElementValue.TypeName)
                            If (oElementTypeFromSemEnv Is Nothing) Then
                                oElementTypeFromSemEnv = FMType.NewTypeFromValueTemplate(oListElementValue)
                            End If
                        End If
                    End If

                    'updates 
                    If (oElementTypeFromSemEnv Is Nothing) Then
                        ' Reached when the list is empty or no element type could be found; the
                        ' name alone decides. Example: an unknown element type name "MyStruct"
                        ' gives a structure type named "mystruct", a name containing "list" a list
                        ' of "unknownType", and anything else a text base type.
                        step_ = 110

                        Dim sLower As String = itemValue.List.ItemListTypeName.ToLowerInvariant
                        If (sLower.Contains("struct")) Then
                            oElementTypeFromSemEnv = FMType.NewStructureType(sLower)
                        ElseIf (sLower.Contains("list")) Then
                            'last resort
                            oElementTypeFromSemEnv = FMType.NewListType(sLower, "unknownType")
                        Else
                            'last resort, not already handled so this is a scalar type
                            oElementTypeFromSemEnv = FMType.NewBaseType(sLower, TypeRD.E_BASETYPE.Text)
                        End If
                    End If

                    Dim iUsableLCount As Integer
                    step_ = 115
                    ' Shown element count is the smaller of Count and MAX_LIST_COUNT: 1500
                    ' elements with the default limit give 1000 rows.
                    iUsableLCount = CInt(IIf((itemValue.List.Count > MAX_LIST_COUNT), MAX_LIST_COUNT, itemValue.List.Count))
                    Dim oListItem As Row
                    step_ = 120

                    ' Trims element rows beyond the limit. Example: 1200 existing children and a
                    ' limit of 1000 remove everything from the row of child index 1000 through the
                    ' last row of lvItem's subtree, including their descendants.
                    If (lvItem.Node.Children > iUsableLCount) Then
                        step_ = 125
                        oListItem = GetChildRowAtIndex(lvItem, iUsableLCount)
                        Dim iStartRowIdx As Integer = oListItem.Index
                        Dim nRCRange As CellRange = lvItem.Node.GetCellRange()
                        step_ = 130
                        lvItem.Grid.Rows.RemoveRange(iStartRowIdx, nRCRange.BottomRow - iStartRowIdx + 1)
                    End If
                    step_ = 135
                    ' The value cell shows the full count, such as "[... 1500 items]", even when
                    ' fewer rows are shown; it is written directly and does not count as a change.
                    lvItem.Item(1) = New StringBuilder("[... ").Append(CStr(itemValue.List.Count)).Append(" items]").ToString()
                    Dim oNode As Node = Nothing
                    Dim oNodeRow As Row = Nothing
                    Dim oElementValue As FMValue
                    Dim bValueChange As Boolean
                    step_ = 140
                    For iIdx As Integer = 0 To iUsableLCount - 1
                        oElementValue = itemValue.List(iIdx)
                        step_ = 145
                        ' Children grows as rows are added, so an index past the current children
                        ' means a new element row labelled "[iIdx]" with the element type name; a
                        ' new row counts as a change.
                        If ((iIdx + 1) > lvItem.Node.Children) Then
                            step_ = 150
                            oNodeRow = AddNodeToRow(lvItem)
                            oNodeRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.VALUE_INPUT)
                            step_ = 155
                            oNodeRow.Item(0) = New StringBuilder("[").Append(CStr(iIdx)).Append("]").ToString()
                            oNodeRow.Item(2) = itemValue.List.ItemListTypeName
                            bValueChange = True
                        Else
                            'change value?
                            If (iIdx = 0) Then
                                step_ = 160
                                oNode = lvItem.Node.GetNode(NodeTypeEnum.FirstChild)
                            Else
                                step_ = 165
                                oNode = oNode.GetNode(NodeTypeEnum.NextSibling)
                            End If
                            If (oNode IsNot Nothing) Then
                                oNodeRow = oNode.Row
                            End If
                        End If
                        step_ = 170
                        If (oNodeRow IsNot Nothing) Then
                            step_ = 180
                            ' Nested list elements with more than 10 items are deferred: the row
                            ' gets a UserData array of tag, type and value, a single "..." child
                            ' so it can be opened, and a summary in its value cell;
                            ' LvVars_BeforeCollapse later replaces this with real rows.
                            If ((oElementTypeFromSemEnv.isList) AndAlso (oElementValue.List.Count > 10)) Then
                                Dim oOpRow As Row = Nothing
                                If (oNodeRow.UserData Is Nothing) Then
                                    step_ = 190
                                    oNodeRow.UserData = New Object() {ToExpandTag, oElementTypeFromSemEnv, oElementValue}
                                    step_ = 195
                                    oOpRow = AddNodeToRow(oNodeRow)
                                    step_ = 200
                                    oOpRow.Item(0) = "..."
                                    step_ = 205
                                    oNodeRow.Item(1) = New StringBuilder("<...").Append(CStr(oElementValue.List.Count)).Append(" items, Click to expand!>").ToString()
                                    oNodeRow.Node.Expanded = False
                                    oNodeRow.Node.Collapsed = True
                                    Continue For
                                Else
                                    step_ = 210
                                    Dim sTag As String = CStr(DirectCast(oNodeRow.UserData, Object())(0))
                                    ' A row still waiting for expansion is skipped on every
                                    ' refresh, so its summary keeps the count captured when it was
                                    ' deferred.
                                    If (sTag = ToExpandTag) Then
                                        Continue For
                                    End If
                                End If
                            End If
                            step_ = 220
                            ' Recurses into each element with the resolved element type; for
                            ' structure elements the first pass builds the field rows through
                            ' PopulateVarItem.
                            If (UpdateItemValue(oNodeRow, oElementTypeFromSemEnv, oElementValue, Level + 1)) Then
                                bValueChange = True
                            End If
                        End If
                    Next
                    Return bValueChange

                ' Other subtypes are not shown and report no change.
                Case Else
                    Return (False)
            End Select

            Dim sValue As String
            ' Empty values are passed as "" with the empty flag set; others are formatted by
            ' ToUIString with 1024 as first argument.
            If (itemValue.IsEmpty) Then
                sValue = ""
                emptyValue = True
            Else
                sValue = itemValue.ToUIString(1024, "")
            End If

            step_ = 20
            Return (UpdateListviewItem(lvItem, sValue, emptyValue))

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "Value=" & itemValue.ToUIString(64, ""))
        Finally
            If (lvItem.Node IsNot Nothing) Then
                lvItem.Node.Collapsed = expanded
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes a value cell and its highlight. Unchanged text resets the normal style; a new empty
    ''' value shows "(empty)" in the normal style; any other new text is written highlighted and
    ''' returns True. Because an unchanged cell is reset on the next pass, the highlight marks
    ''' values changed since the previous refresh. An empty value never equals the shown "(empty)",
    ''' so it is rewritten on each pass and never counts as a change.
    ''' </summary>
    Private Function UpdateListviewItem(ByVal lvItem As Row, ByVal newStringValue As String, ByVal setEmptyValue As Boolean) As Boolean
        Dim step_ As Integer
        Try
            Dim csHilight As CellStyle = LvVars.Styles("HilightColor")
            Dim csNormal As CellStyle = LvVars.Styles("NormalColor")
            step_ = 10
            Dim lvSv As String = DirectCast(lvItem.Item(1), String)
            If (lvSv = newStringValue) Then
                step_ = 15
                If (lvItem.Style IsNot csNormal) Then
                    lvItem.Style = csNormal
                End If
            Else
                If (setEmptyValue) Then
                    step_ = 20
                    lvItem.Item(1) = "(empty)"
                    lvItem.Style = csNormal
                Else
                    step_ = 30
                    lvItem.Item(1) = newStringValue
                    lvItem.Style = csHilight

                    Return (True)
                End If
            End If
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return (False)
    End Function

    ''' <summary>
    ''' Switches the control to watcher mode: clears both grids, starts empty tables, stores both
    ''' environments, hides the values grid and attaches the context menu. Must precede
    ''' UpdateVarWatcher, which needs m_RunEnv and m_VarList.
    ''' </summary>
    Public Function InitForVarWatcher(ByVal semEnv As FMSemanticEnv, ByVal runEnv As FMRuntimeEnv) As Boolean
        Dim step_ As Integer
        Try
            m_RootHereMode = False
            ' Root mode and its menu check are cleared so a new session starts unrooted.
            mnuCtxRootHere.Checked = False


            step_ = 10
            ClearVars()

            step_ = 20
            ClearValues()

            m_VarList = New Dictionary(Of String, FMVar)(StringComparer.OrdinalIgnoreCase)

            step_ = 30
            m_SemEnv = semEnv
            step_ = 35
            m_RunEnv = runEnv

            step_ = 40
            m_GroupTable = New Dictionary(Of String, Row)(StringComparer.OrdinalIgnoreCase)
            m_VarTable = New Dictionary(Of String, Row)(StringComparer.OrdinalIgnoreCase)

            step_ = 50
            'In VarWatcher mode hides the Values Panel and uses maximum VarList's
            Splitter1.Visible = False
            ' The values pane and splitter are hidden and the variables grid fills the control.
            LvValues.Visible = False
            LvVars.Dock = DockStyle.Fill

            step_ = 60
            'Autosize with extended last column
            SetCommonColumnSize(False)
            'Add additional context menu
            LvVars.ContextMenuStrip = ctxMenu

            ' The flag is set last, so if an earlier step throws the control stays out of watcher
            ' mode.
            m_VarWatcherMode = True

            Return (True)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return (False)
    End Function

    ''' <summary>
    ''' Rebuilds the watcher from VarList: clears both grids, the row tables and m_VarList, then
    ''' adds and refreshes as UpdateVarWatcher does. VarList must not share storage with m_VarList,
    ''' which is emptied here before VarList is read.
    ''' </summary>
    Public Sub ResetVarWatcher(ByVal VarList As ArrayList)
        Dim step_ As Integer
        Try
            step_ = 10
            ClearVars()
            ClearValues()

            step_ = 20
            ' New case-insensitive tables are needed because ClearVars empties the grid but leaves
            ' the old row references in place.
            m_GroupTable = New Dictionary(Of String, Row)(StringComparer.OrdinalIgnoreCase)
            m_VarTable = New Dictionary(Of String, Row)(StringComparer.OrdinalIgnoreCase)

            step_ = 30
            m_VarList.Clear()

            step_ = 40
            UpdateVarWatcher(VarList)
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only a True argument has an effect, turning off the grid's AutoResize; False leaves the grid
    ''' as it is.
    ''' </summary>
    Public Sub SetCommonColumnSize(ByVal AutosizeAllCols As Boolean)
        If (AutosizeAllCols) Then
            LvVars.AutoResize = False
        End If
    End Sub

    ''' <summary>
    ''' Widths in column order, one per grid column, in the form SetColumnSizes accepts.
    ''' </summary>
    Public Function GetColumnSizes() As Integer()
        Dim Result As New List(Of Integer)
        For Each oc As Column In LvVars.Cols
            Result.Add(oc.Width)
        Next
        Return Result.ToArray()
    End Function

    ''' <summary>
    ''' Applies widths by position; extra entries are ignored and columns beyond the array keep
    ''' their width, so three widths on a four-column grid leave the fourth unchanged. An empty
    ''' array does nothing.
    ''' </summary>
    Public Sub SetColumnSizes(ByVal Widths() As Integer)
        If (Widths.Length > 0) Then
            Dim idx As Integer = 0
            For Each oc As Column In LvVars.Cols
                If (Not idx > UBound(Widths)) Then
                    oc.Width = Widths(idx)
                End If
                idx += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' The value column starts hidden after Init; callers show it through this method.
    ''' </summary>
    Public Sub ShowColumnValue(ByVal showValue As Boolean)
        LvVars.Cols(ColumnsForVars.eVarValue).Visible = showValue
    End Sub

    ''' <summary>
    ''' Expanding stops after about 10 seconds on large trees, leaving later rows unchanged.
    ''' </summary>
    Public Sub ExpandAll()
        DoExpandAllVars()
    End Sub

    Public Sub CollapseAll()
        DoCollapseAllVars()
    End Sub

    ''' <summary>
    ''' Leaves root mode before rebuilding because UpdateVarWatcher drops unrooted names while
    ''' m_RootHereMode is True; here every variable in the list is shown again.
    ''' </summary>
    Public Sub RefreshAll()
        Dim wasRooted As Boolean = m_RootHereMode
        m_RootHereMode = False
        mnuCtxRootHere.Checked = False


        ' m_CachedVars is preferred while a root is active. The ArrayList is filled before
        ' ResetVarWatcher clears m_VarList.
        If (wasRooted AndAlso m_CachedVars.Count > 0) Then
            ' Example: after rooting at "Order", the cached copy still holds every variable, so
            ' all of them return rather than only "Order".
            Dim vList As New ArrayList
            vList.AddRange(m_CachedVars)
            ResetVarWatcher(vList)
        Else
            Dim vList As New ArrayList
            vList.AddRange(m_VarList.Values)
            ResetVarWatcher(vList)
        End If
    End Sub

    ''' <summary>
    ''' Finds the next row whose name, or value with onValues, contains sText, or equals it with
    ''' matchExact, ignoring case, then selects and scrolls to it. With FindNext and a selection the
    ''' search starts after the selected row and, if nothing follows, restarts once from row 1.
    ''' onAllNodes also descends into collapsed nodes.
    ''' </summary>
    Public Function QuickSearch(ByVal sText As String, ByVal FindNext As Boolean, ByVal onValues As Boolean, ByVal matchExact As Boolean, ByVal onAllNodes As Boolean) As Boolean
        Dim step_ As Integer
        Try
            ' Only the header row exists, so there is nothing to search.
            If (LvVars.Rows.Count = 1) Then
                Return (False)
            End If
            step_ = 10
            Dim lvItem As Row
            ' Row 1 is the first data row; row 0 is the header.
            If (LvVars.Rows.Selected.Count = 0) Or (Not FindNext) Then
                step_ = 20
                lvItem = LvVars.Rows(1)
            Else
                step_ = 30
                lvItem = DoFindNextOnVars(LvVars.Rows.Selected(0), onAllNodes)
            End If
            ' Selections are cleared before searching so only the match ends selected; with no
            ' match nothing stays selected.
            DoUnselectAllVars()
            DoUnselectAllValues()

            If (sText Is Nothing) Then
                Return (False)
            End If

            If (LvVars.Rows.Count = 1) Then
                Return (False)
            End If

            step_ = 40
            While lvItem IsNot Nothing
                step_ = 50
                If (QuickSearchForItem(sText, lvItem, matchExact, onValues)) Then
                    Return (True)
                End If
                step_ = 60
                lvItem = DoFindNextOnVars(lvItem, onAllNodes)
            End While

            step_ = 70
            ' Retried with FindNext False, which starts at row 1 and cannot recurse again.
            ' Example: with the last match selected, the next call wraps around to the first
            ' match.
            If (FindNext) Then
                step_ = 80
                Return (QuickSearch(sText, False, onValues, matchExact, onAllNodes))
            End If

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return (False)
    End Function

    ''' <summary>
    ''' Tests one row in the chosen column and, on a match, scrolls to it and selects it; returns
    ''' whether it matched.
    ''' </summary>
    Private Function QuickSearchForItem(ByVal sText As String, ByVal oItem As Row, ByVal matchExact As Boolean, ByVal onValues As Boolean) As Boolean
        Dim step_ As Integer
        Try
            Dim column As ColumnsForVars = ColumnsForVars.eVarName
            ' forced to search only on var name
            If (onValues) Then
                column = ColumnsForVars.eVarValue
            End If

            step_ = 5
            Dim sv As String = DirectCast(oItem(column), String)
            If (Not matchExact) Then
                step_ = 10

                ' sText is matched literally as a substring. Example: searching "[0]" matches
                ' only names containing the text "[0]".
                If (sv IsNot Nothing AndAlso sv.ToLowerInvariant.Contains(sText.ToLowerInvariant)) Then
                    step_ = 20
                    oItem.Node.EnsureVisible()
                    oItem.Selected = True

                    Return (True)
                End If

            Else
                step_ = 25

                ' In exact mode an empty search matches the first row whose cell has no text,
                ' which VB treats as equal to an empty string.
                If (sv = "" And sText = "") Then
                    oItem.Node.EnsureVisible()
                    oItem.Selected = True

                    Return (True)
                End If

                step_ = 30
                If (sv IsNot Nothing AndAlso sv.ToLowerInvariant = sText.ToLowerInvariant) Then
                    step_ = 40
                    oItem.Node.EnsureVisible()
                    oItem.Selected = True

                    Return (True)
                End If

            End If
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return (False)
    End Function

    ''' <summary>
    ''' Clears both grids but not m_VarList or the row tables; ClearVars and ClearValues queue this
    ''' method when called off the grid's thread.
    ''' </summary>
    Public Sub Clear()
        Dim step_ As Integer
        Try
            step_ = 10
            ClearVars()

            step_ = 20
            ClearValues()
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

#End Region

#Region " Management "

    ''' <summary>
    ''' Builds the rows of one variable: finds or creates its group row, adds the variable row under
    ''' it or at top level when the group name is empty, records it in m_VarTable, fills name, type
    ''' and description, and lets PopulateVarItem add the type's rows. Must run on the grid's
    ''' thread.
    ''' </summary>
    Private Sub AddVarItemToLV(ByVal oFMVar As FMVar)
        Dim step_ As Integer
        Try

            ' Set before any row changes so collapse events caused by the node changes below are
            ' ignored; cleared in Finally.
            m_LockEvents = True

            'this function must never be called synchronously from this code
            If (LvVars.InvokeRequired) Then
                Throw (New Exception("Invoke required"))
            End If


            Dim grpRow As Row = Nothing
            Dim grpName As String = oFMVar.Group
            If (Not grpName = "") Then
                ' Groups are shared by name: the first variable of a group creates its row and
                ' picks the group icon from its own role, and later variables of that group reuse
                ' it whatever their role.
                If (m_GroupTable.ContainsKey("K" & grpName)) Then
                    grpRow = m_GroupTable("K" & grpName)
                Else
                    grpRow = LvVars.AddItem(grpName) : grpRow.IsNode = True
                    grpRow.Item(ColumnsForVars.eVarName) = grpName
                    ' GroupTag as UserData marks this row as a group for every other handler.
                    grpRow.UserData = GroupTag

                    Select Case oFMVar.Role
                        Case FMVar.E_VAR_ROLE.ParDef
                            grpRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.GROUP_PARAMETER_DEFS)
                        Case FMVar.E_VAR_ROLE.CondVar
                            grpRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.GROUP_WITH_CONDITIONS)
                        Case FMVar.E_VAR_ROLE.ExpressionVariable
                            grpRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.FUNCSET)
                        Case Else
                            grpRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.GROUP_VAR)
                    End Select

                    m_GroupTable.Add("K" & grpName, grpRow)


                    ' Groups created by a FuncItem start expanded.
                    If (oFMVar.Role = FMVar.E_VAR_ROLE.FuncItem) Then
                        grpRow.Node.Expanded = True
                    End If
                End If
            End If

            step_ = 10
            Dim aRow As Row = Nothing
            If (grpRow IsNot Nothing) Then
                step_ = 15
                ' Adding under the group places the row after the group's last descendant, keeping
                ' variables in insertion order within the group.
                aRow = AddNodeToRow(grpRow)
                grpRow.Node.Expanded = True
            Else
                step_ = 20
                ' An empty group name gives a top-level row appended at the end.
                aRow = LvVars.AddItem("")
            End If

            aRow.IsNode = True
            aRow.Node.Collapsed = True

            ' Add throws for a name already present; this table is only replaced by the init and
            ' reset methods, so adding a shown name again fails and is reported through the
            ' handler below.
            m_VarTable.Add(oFMVar.Name, aRow)

            Select Case oFMVar.Role
                Case FMVar.E_VAR_ROLE.ParDef
                    aRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.PAR_DEF)
                Case FMVar.E_VAR_ROLE.CondVar
                    aRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.NODE_COND)
                Case FMVar.E_VAR_ROLE.FuncItem
                    aRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.FUNCITEM)
                Case FMVar.E_VAR_ROLE.ExpressionVariable
                    aRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.EXPRESSION)
                Case Else
                    aRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.VAR)
            End Select


            step_ = 30
            ' UserData holds the type name; the click handler passes it to AddValuesToLvValues and
            ' the drag payload uses it as Type.
            aRow.UserData = oFMVar.TypeName
            aRow.Item(ColumnsForVars.eVarName) = oFMVar.Name
            aRow.Item(ColumnsForVars.eTypeName) = oFMVar.TypeName

            step_ = 35
            aRow.Item(ColumnsForVars.eTypeDescription) = oFMVar.Description

            If (m_VarWatcherMode) Then
                aRow.Item(ColumnsForVars.eVarValue) = ""
            Else
                aRow.Item(ColumnsForVars.eVarValue) = ""
            End If


            step_ = 70
            ' Unknown types leave the row without children; known ones let PopulateVarItem replace
            ' the type cell with the formatted type name and add child rows.
            Dim oFMType As FMType = m_SemEnv.LookupType(oFMVar.TypeName)
            If ((oFMType IsNot Nothing)) Then
                step_ = 80
                PopulateVarItem(aRow, oFMType, 0)
            End If

            ' FuncItem rows start expanded so their contents show at once.
            If (oFMVar.Role = FMVar.E_VAR_ROLE.FuncItem) Then
                aRow.Node.Expanded = True
            End If

        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        Finally
            m_LockEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Removes a variable's rows: first all descendants, then the row, then its table entry. Must
    ''' run on the grid's thread; a name without a row is ignored.
    ''' </summary>
    Private Sub RemoveVarItemToLV(ByVal oFMVar As FMVar)
        Try
            'this function must never be called synchronously from this code
            If (LvVars.InvokeRequired) Then
                Throw (New Exception("Invoke required"))
            End If

            If Not (m_VarTable.ContainsKey(oFMVar.Name)) Then
                Return
            End If

            Dim lRow As Row = m_VarTable(oFMVar.Name)
            ' Descendants go first because RemoveItem deletes only the single row at that index.
            RemoveAllChildren(lRow)
            lRow.Grid.RemoveItem(lRow.Index)
            m_VarTable.Remove(oFMVar.Name)

        Catch ex As Exception
            ' The entry is dropped even when removal fails, so a later add of this name does not
            ' hit a stale row reference.
            m_VarTable.Remove(oFMVar.Name)
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds rows for every variable in m_VarList between BeginUpdate and EndUpdate, so the grid
    ''' repaints once at the end.
    ''' </summary>
    Private Sub AddItemToLVVars(Optional ByVal autosizeColumn As Boolean = True)
        Dim step_ As Integer
        Try
            LvVars.BeginUpdate()
            For Each oVar As FMVar In m_VarList.Values
                step_ = 10
                AddVarItemToLV(oVar)
            Next
            If (autosizeColumn) Then
                step_ = 20
                SetCommonColumnSize(True)
            End If
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        Finally
            LvVars.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Builds schema rows for a type under lvItem. Base types only set the type cell. Lists in
    ''' watcher mode are labelled "LIST" and left for UpdateItemValue to fill from values; otherwise
    ''' a "[#]" child carrying the element type name is added and filled recursively. Structures
    ''' lose all children and get one row per field, recursing into each field's type. The row ends
    ''' collapsed.
    ''' </summary>
    Private Sub PopulateVarItem(ByVal lvItem As Row, ByVal itemType As FMType, ByVal Level As Integer)
        If (lvItem Is Nothing) Then
            Return
        End If

        Dim step_ As Integer
        Try
            ' Levels above MAX_RECURSE_LEVEL stop here, ending recursion through types that
            ' contain themselves.
            If (Level > MAX_RECURSE_LEVEL) Then
                Return
            End If

            Select Case itemType.subType
                Case TypeRD.E_SUBTYPE.BaseType
                    lvItem.Item(ColumnsForVars.eTypeName) = itemType.FormattedUITypeName

                Case TypeRD.E_SUBTYPE.ListType
                    If (m_VarWatcherMode) Then
                        lvItem.Item(ColumnsForVars.eTypeName) = "LIST"
                    Else
                        step_ = 100
                        Dim cms As Row = AddNodeToRow(lvItem)
                        cms.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.VAR)
                        cms.Item(0) = IndexOfOperator
                        cms.UserData = itemType.ItemListTypeName
                        Dim oFMType As FMType = m_SemEnv.LookupType(itemType.ItemListTypeName)
                        If ((oFMType IsNot Nothing)) Then
                            PopulateVarItem(cms, oFMType, Level + 1)
                        End If
                    End If

                Case TypeRD.E_SUBTYPE.StructureType
                    lvItem.Item(ColumnsForVars.eTypeName) = itemType.FormattedUITypeName
                    RemoveAllChildren(lvItem)
                    Dim fields As FMField() = m_SemEnv.LookupFields(itemType.Name)
                    For Each oFMField As FMField In fields
                        Dim oFieldName As String = oFMField.Name
                        'dictionary generated struct is enclosed with '{'
                        If (oFieldName.IndexOfAny(SyntaxRD.IllegalFieldChars.ToCharArray) >= 0) Then
                            ' A field name containing any character of SyntaxRD.IllegalFieldChars
                            ' is shown as "{name}"; UpdateItemValue strips the braces again to
                            ' match the field.
                            oFieldName = New StringBuilder("{").Append(oFieldName).Append("}").ToString()
                        End If

                        step_ = 200
                        Dim filRow As Row = AddNodeToRow(lvItem)
                        filRow.Node.Image = m_CachedIcons(E_ELEMENT_IMGKEY.TYPE_FIELD)
                        filRow.Item(ColumnsForVars.eVarName) = oFieldName
                        filRow.Item(ColumnsForVars.eTypeDescription) = oFMField.Desc
                        ' Field rows carry their type name as UserData like variable rows, so
                        ' clicks, drags and GetRootVarText treat them the same way.
                        filRow.UserData = oFMField.TypeName
                        Dim oFMType As FMType = m_SemEnv.LookupType(oFMField.TypeName)
                        If ((oFMType IsNot Nothing)) Then
                            PopulateVarItem(filRow, oFMType, Level + 1)
                        End If
                    Next
            End Select

            lvItem.Node.Collapsed = True
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fills the values grid with the value entries of typeName: the grid is cleared first and left
    ''' empty for group rows, unknown types, or when GetValuesInfos returns Nothing. A Nothing
    ''' typeName returns before clearing, leaving earlier entries shown.
    ''' </summary>
    Private Sub AddValuesToLvValues(ByVal typeName As String)
        Dim step_ As Integer
        Try
            If (typeName Is Nothing) Then
                Exit Sub
            End If
            ClearValues()
            If (typeName = GroupTag) Then
                Exit Sub
            End If
            Dim oFMType As FMType = m_SemEnv.LookupType(typeName)
            If (oFMType Is Nothing) Then
                Exit Sub
            End If
            step_ = 40
            Dim ValuesList As ListDictionary = Util.GetValuesInfos(oFMType)
            If (ValuesList Is Nothing) Then
                Exit Sub
            End If
            For Each oInfo As ValueInfo In ValuesList.Values
                Dim lRow As Row
                step_ = 70
                lRow = LvValues.AddItem(oInfo.Text)
                step_ = 80
                lRow.Item(ColumnsForValues.eDescription) = oInfo.Desc
                ' Each entry's icon comes from the shared image list by the entry's Icon value.
                LvValues.SetCellImage(lRow.Index, ColumnsForValues.eName, RDImageListManager.GetImageList().Images(oInfo.Icon))
            Next
            LvValues.AutoSizeRows()
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the expression path of a row by walking up its parents: group rows contribute
    ''' nothing, bracketed names attach directly and other names join with a dot. Example: field
    ''' "Qty" under element "[2]" of list "Items" in variable "Order" gives "Order.Items[2].Qty"; a
    ''' variable directly under a group gives just its name, and a group row gives "".
    ''' </summary>
    Private Function GetCompleteVarText(ByVal lvItem As Row) As String
        If (lvItem Is Nothing) Then
            Return ("")
        End If

        Dim tag As String = TryCast(lvItem.UserData, String)
        If (tag = GroupTag) Then
            Return ""
        End If

        Dim toShow As String = DirectCast(lvItem.Item(0), String)
        Dim parentNode As Node = lvItem.Node.GetNode(NodeTypeEnum.Parent)
        If (parentNode Is Nothing) Then
            Return (toShow)
        End If

        Dim parentText As String = GetCompleteVarText(parentNode.Row)
        ' VB Like with "[[]*[]]" matches text that starts with "[" and ends with "]", such as
        ' "[2]" or the "[#]" placeholder.
        If (toShow Like "[[]*[]]") Then
            Return (parentText & toShow)
        ElseIf (parentText <> "") Then
            Return (parentText & "." & toShow)
        Else
            Return (toShow)
        End If
    End Function


    'get name of first inheritance level (father of row item)
    Private Function GetRootVarText(ByVal lvItem As Row) As String
        ' Walks up to the top-level variable, returning the name of the ancestor whose parent is a
        ' group or that has no parent. Returns "" for group rows and whenever a parent on the way
        ' has no string UserData, as value-built element rows do. Example: "Qty" under variable
        ' "Order" in a group gives "Order"; a field under element "[0]" gives "".
        If (lvItem Is Nothing) Then
            Return ("")
        End If

        Dim tag As String = TryCast(lvItem.UserData, String)
        If (tag = GroupTag) Then
            'we are at root level, we can't retrieve a root
            Return ""
        End If

        Dim toShow As String = DirectCast(lvItem.Item(0), String)
        Dim parentNode As Node = lvItem.Node.GetNode(NodeTypeEnum.Parent)
        If (parentNode Is Nothing) Then
            Return (toShow)
        End If

        tag = TryCast(parentNode.Row.UserData, String)
        ' TryCast gives Nothing for non-string UserData, and Nothing equals "" in VB, so element
        ' rows and deferred-list rows both stop the walk here.
        If (tag = "") Then
            Return "" ' skip indexing variables
        End If

        'ps: if our parent itself is a group, we are the root item
        If (tag <> GroupTag) Then
            Return GetRootVarText(parentNode.Row)
        Else
            Return toShow
        End If
    End Function

    'get name of first inheritance level (children of row item)
    Private Function GetFirstLevelVarText(ByVal lvItem As Row) As String

        ' Returns the names of lvItem's children joined by commas, skipping group rows; a group
        ' holding "A" and "B" gives "A,B". Non-node or childless rows give "". Used by the
        ' snapshot actions when GetRootVarText finds no root.
        If (lvItem Is Nothing) Then
            Return ("")
        End If

        If (Not lvItem.IsNode) Then
            Return ("")
        End If

        If (lvItem.Node.Children = 0) Then
            Return ("")
        End If

        Dim tag As String = String.Empty
        Dim cell As String = String.Empty
        Dim childList As New List(Of String)

        Dim child As Node = lvItem.Node.GetNode(NodeTypeEnum.FirstChild)
        Do While child IsNot Nothing
            tag = TryCast(child.Row.UserData, String)
            If (tag <> GroupTag) Then
                cell = CStr(child.Row(0))
                childList.Add(cell)
            End If
            child = child.GetNode(NodeTypeEnum.NextSibling)
        Loop

        Return (Join(childList.ToArray, ","))
    End Function

#End Region

#Region " EVENTS "

#Region " LvVars "

    ''' <summary>
    ''' In watcher mode, after a node collapses, reselects the row and scrolls to it; BeginInvoke
    ''' queues both so they run after the grid has finished the collapse.
    ''' </summary>
    Private Sub LvVars_AfterCollapse(sender As Object, e As RowColEventArgs) Handles LvVars.AfterCollapse
        If (m_LockEvents) Then
            Return
        End If

        If (Not m_VarWatcherMode) Then
            Return
        End If

        Dim Selected As Row = LvVars.Rows(e.Row)
        Try
            Me.BeginInvoke(New MethodInvoker(AddressOf Selected.Node.Select))
            Me.BeginInvoke(New MethodInvoker(AddressOf Selected.Node.EnsureVisible))
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a deferred nested list: when the row's UserData still carries ToExpandTag, the "..."
    ''' child is removed, the tag becomes "$EXPANDED$" so UpdateItemValue no longer skips it, and
    ''' its elements are built from the stored type and value at level 0. Ignored outside watcher
    ''' mode and while rows are being built.
    ''' </summary>
    Private Sub LvVars_BeforeCollapse(sender As Object, e As RowColEventArgs) Handles LvVars.BeforeCollapse
        If (m_LockEvents) Then
            Return
        End If

        If (Not m_VarWatcherMode) Then
            Return
        End If

        Dim Selected As Row = LvVars.Rows(e.Row)
        If (IsArray(Selected.UserData)) Then
            If CStr(DirectCast(Selected.UserData, Object())(0)) = ToExpandTag Then
                Try
                    Me.Cursor = Cursors.WaitCursor

                    Me.SuspendLayout()
                    LvVars.SuspendLayout()

                    LvVars.BeginInit()

                    Dim itemType As FMType = DirectCast(DirectCast(Selected.UserData, Object())(1), FMType)
                    Dim itemValue As FMValue = DirectCast(DirectCast(Selected.UserData, Object())(2), FMValue)
                    ' Removing the placeholder first lets the element rows start at child index 0.
                    Selected.Node.GetNode(NodeTypeEnum.FirstChild).RemoveNode()
                    Selected.UserData = New Object() {"$EXPANDED$", Nothing, Nothing}
                    UpdateItemValue(Selected, itemType, itemValue, 0)

                Catch ex As Exception
                    VBNetUtility.ErrHandler(ex, "")
                Finally
                    LvVars.EndInit()
                    LvVars.ResumeLayout()
                    Me.ResumeLayout()
                    LvVars.PerformLayout()
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ' select a row by clicking on it
    Private Sub LvVars_Click(sender As Object, e As EventArgs) Handles LvVars.Click
        ' Uses the first selected row: fills the values grid for its type, updates the tooltip in
        ' watcher mode with text trimmed to 128 characters, and raises ItemClick only for
        ' non-group rows.
        If LvVars.Rows.Selected.Count > 0 Then
            Dim Selected As Row = LvVars.Rows.Selected(0)
            Dim _type As String = TryCast(Selected.UserData, String)
            Dim varName As String = DirectCast(Selected.Item(0), String)
            Dim varValue As String = DirectCast(Selected.Item(1), String)

            AddValuesToLvValues(_type)

            If (_type = GroupTag) Then
                If (m_VarWatcherMode) Then
                    tTip.SetToolTip(LvVars, VBNetUtility.StringUtil.TrimWithRightEllipsis(varName, 128, False))
                End If
                Return
            End If

            If (m_VarWatcherMode) Then
                tTip.SetToolTip(LvVars, VBNetUtility.StringUtil.TrimWithRightEllipsis(varName & " = '" & varValue & "'", 128, False))
            End If

            RaiseEvent ItemClick(Me, New ItemClickArgs(Selected))
        End If
    End Sub

    ' double-click on a variable, I return it to someone to be added to the editor
    Private Sub LvVars_DoubleClick(sender As Object, e As EventArgs) Handles LvVars.DoubleClick
        ' Row 0 is the header; a double click there is ignored rather than acting on an earlier
        ' selection.
        If (LvVars.MouseRow = 0) Then
            Return
        End If
        If LvVars.Rows.Selected.Count > 0 Then
            Dim lItem As Row = LvVars.Rows.Selected(0)
            Dim _type As String = TryCast(lItem.UserData, String)
            If (_type = GroupTag) Then
                Return
            End If

            ' The full path, such as "Order.Items[2]", is what listeners receive; group rows raise
            ' nothing.
            Dim lastVarText As String = GetCompleteVarText(lItem)
            RaiseEvent ItemDblClick(Me, New ItemDblClickArgs(lastVarText))
        End If
    End Sub

#End Region

#Region " LvValues "

    ''' <summary>
    ''' Raises ItemDblClick with the name cell of the selected value row; header double clicks are
    ''' ignored.
    ''' </summary>
    Private Sub LvValues_DoubleClick(sender As Object, e As EventArgs) Handles LvValues.DoubleClick
        If (LvValues.MouseRow = 0) Then
            Return
        End If

        If LvValues.Rows.Selected.Count > 0 Then
            Dim lItem As Row = LvValues.Rows.Selected(0)

            RaiseEvent ItemDblClick(Me, New ItemDblClickArgs(DirectCast(lItem.Item(0), String)))
        End If
    End Sub

#End Region

#End Region

#Region " DRAG AND DROP "

    ''' <summary>
    ''' Drag state shared by both grids: the press point, and a flag armed by BeforeMouseDown on a
    ''' left single click over a cell and cleared on mouse up or once a drag starts.
    ''' </summary>
    Private _ptDown As Point
    Private _startDrag As Boolean
    Private _checkingDrag As Boolean


    Private Sub LvVars_BeforeMouseDown(sender As System.Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles LvVars.BeforeMouseDown
        ' Requiring one click keeps double clicks from arming a drag.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then
            Dim rCount As Integer = LvVars.MouseRow
            If rCount > -1 Then
                If LvVars.HitTest(e.X, e.Y).Type = HitTestTypeEnum.Cell Then
                    _checkingDrag = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the pressed row as m_contextItem together with the press point; the selection is
    ''' forced to this row alone so drag and menu act on it.
    ''' </summary>
    Private Sub LvVars_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LvVars.MouseDown
        Try
            ' Pick the row and the column clicked
            Dim r As Int32 = LvVars.MouseRow
            If r <= 0 Then
                m_contextItem = Nothing
                Return
            End If
            Dim R0 As Row = LvVars.Rows(r)
            If R0 Is Nothing Then
                m_contextItem = Nothing
                Return
            End If

            DoUnselectAllVars()
            R0.Selected = True

            _ptDown = New Point(e.X, e.Y)
            m_contextItem = R0
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Two roles: while a drag is armed, starts it once the pointer has moved far enough; otherwise
    ''' shows the watcher tooltip for the hovered cell.
    ''' </summary>
    Private Sub LvVars_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LvVars.MouseMove
        If _checkingDrag Then
            If (m_contextItem Is Nothing) Then
                _checkingDrag = False
                Return
            End If
            Dim r As Int32 = LvVars.MouseRow
            If _checkingDrag AndAlso r >= LvVars.Rows.Fixed Then
                If e.Button = MouseButtons.Left AndAlso LvVars.Rows(r).Selected Then
                    ' Distance is the sum of the horizontal and vertical moves: 3 right and 3 down
                    ' gives 6 and starts the drag, while 2 and 3 gives 5 and does not.
                    If (Math.Abs(_ptDown.X - e.X) + Math.Abs(_ptDown.Y - e.Y)) > 5 Then
                        _startDrag = True    ' Distinguish programmatic drag
                        DoStartDragOnVars()
                        _startDrag = False
                        _checkingDrag = False
                    End If
                End If
            End If

        Else


            Dim hitTI As HitTestInfo = LvVars.HitTest(e.X, e.Y)
            If (hitTI.Type <> C1.Win.C1FlexGrid.HitTestTypeEnum.Cell) Then
                tTip.SetToolTip(LvVars, "")
                Return
            End If

            Dim lvItem As Row = LvVars.Rows(hitTI.Row)
            If (lvItem Is Nothing) Then
                Return
            End If

            ' Rows with no UserData, such as value-built element rows, get no new tooltip, so the
            ' previous tip stays.
            If (lvItem.UserData Is Nothing) Then
                Return
            End If

            Dim _type As String = TryCast(lvItem.UserData, String)
            Dim varName As String = DirectCast(lvItem.Item(0), String)
            Dim varValue As String = DirectCast(lvItem.Item(1), String)

            If (m_VarWatcherMode) Then
                Dim sTip As String
                If (_type = GroupTag) Then
                    sTip = VBNetUtility.StringUtil.TrimWithRightEllipsis(varName, 128, False)
                Else
                    sTip = VBNetUtility.StringUtil.TrimWithRightEllipsis(varName & " = '" & varValue & "'", 128, False)
                End If

                ' The tooltip is reassigned only when its text changes, not on every mouse move.
                If (sTip <> tTip.GetToolTip(LvVars)) Then
                    tTip.SetToolTip(LvVars, sTip)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drags the pressed variable row as a VariableItem with its full path; group rows are not
    ''' draggable.
    ''' </summary>
    Private Sub DoStartDragOnVars()
        Dim step_ As Integer
        Try
            step_ = 100
            If (m_contextItem Is Nothing) Then
                Return
            End If

            Dim _type As String = TryCast(m_contextItem.UserData, String)
            If (_type = GroupTag) Then
                Return
            End If

            Dim varName As String = DirectCast(m_contextItem.Item(0), String)
            Dim lastVarText As String = GetCompleteVarText(m_contextItem)

            LvVars.DoDragDrop(New VariableItem(varName, lastVarText, _type, ""), DragDropEffects.All)
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Disarms any pending drag, then sorts only when the click lands on the name column header.
    ''' </summary>
    Private Sub LvVars_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LvVars.MouseUp
        Try
            MouseWait.Activate()
            _checkingDrag = False
            ' See if the mouse is over a header
            Dim hti As HitTestInfo = LvVars.HitTest(e.X, e.Y)

            If hti.Type = HitTestTypeEnum.ColumnHeader AndAlso hti.Column = ColumnsForVars.eVarName Then
                ' Sort by this column
                DoSortOnVars(hti.Column)
            End If
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            MouseWait.HardReset()
        End Try
    End Sub

    ' Manage sort on columns name
    Private Sub DoSortOnVars(ByVal columnIdx As Integer)
        ' Each call flips the direction kept in the static bAlpha, the first call sorting
        ' ascending. Children of every node are bubble-sorted with node moves and collapsed,
        ' repeating until a pass moves nothing, MAX_LIST_COUNT_DEF passes run, or 10 seconds pass
        ' with a message; the grid's Sort then runs in the same direction.
        If (columnIdx <> ColumnsForVars.eVarName) Then
            Exit Sub
        End If

        Dim StartTime As Date = Now
        ' A Static local in an instance method keeps its value per instance between calls, so
        ' clicks alternate between ascending and descending.
        Static bAlpha As Boolean
        bAlpha = Not bAlpha
        LvVars.SuspendLayout()

        Dim bMove As Boolean
        Dim iLoop As Integer
        Do
            iLoop += 1
            bMove = False
            For r As Integer = 1 To LvVars.Rows.Count - 1
                Dim rowNode As Row = LvVars.Rows(r)
                If (rowNode.Node.Children = 0) Then
                    Continue For
                End If

                Dim j As Node = rowNode.Node.GetNode(NodeTypeEnum.FirstChild)
                Do While j IsNot Nothing
                    j.Collapsed = True
                    Dim sCur As String = DirectCast(j.Row(0), String)
                    Dim nLessThanCur As Node = j.GetNode(NodeTypeEnum.PreviousSibling)
                    ' Ascending pass: a node moves up above a previous sibling whose name compares
                    ' greater, and the walk continues after it.
                    If Not (nLessThanCur Is Nothing) AndAlso (bAlpha = True) Then
                        Dim sLess As String = DirectCast(nLessThanCur.Row(0), String)
                        If sLess > sCur Then
                            j.Move(NodeMoveEnum.Up)
                            bMove = True
                            j = j.GetNode(NodeTypeEnum.NextSibling)
                            Continue Do
                        End If
                    End If
                    Dim nGreaterThanCur As Node = j.GetNode(NodeTypeEnum.NextSibling)
                    ' Descending pass: a next sibling whose name compares greater moves up above
                    ' the current node.
                    If Not (nGreaterThanCur Is Nothing) AndAlso (bAlpha = False) Then

                        Dim sGret As String = DirectCast(nGreaterThanCur.Row(0), String)
                        If sGret > sCur Then
                            nGreaterThanCur.Move(NodeMoveEnum.Up)
                            bMove = True
                        End If
                    End If
                    j = j.GetNode(NodeTypeEnum.NextSibling)
                Loop
            Next r
            Dim NowTime As Date = Now
            Dim tExec As TimeSpan = NowTime - StartTime
            If (tExec.TotalSeconds) > 10 Then
                MsgBox("Column reordering on massive data hanged for more than 10 seconds and has been halted.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)

                Exit Do
            End If
        Loop While bMove And (iLoop < MAX_LIST_COUNT_DEF)

        Dim sSortFlag As SortFlags = SortFlags.None
        If (bAlpha) Then
            sSortFlag = SortFlags.Ascending
        Else
            sSortFlag = SortFlags.Descending
        End If
        LvVars.Sort(sSortFlag, columnIdx)
        LvVars.ResumeLayout()
    End Sub

#End Region

#Region " DRAG AND DROP LVVALUES "

    ''' <summary>
    ''' Same drag arming for the values grid, sharing its flags and m_contextItem with LvVars.
    ''' </summary>
    Private Sub LvValues_BeforeMouseDown(sender As System.Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles LvValues.BeforeMouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then
            Dim rCount As Integer = LvValues.MouseRow
            If rCount > -1 Then
                If LvValues.HitTest(e.X, e.Y).Type = HitTestTypeEnum.Cell Then
                    _checkingDrag = True
                End If
            End If
        End If
    End Sub

    Private Sub LvValues_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LvValues.MouseDown
        Try
            ' Pick the row and the column clicked
            Dim r As Int32 = LvValues.MouseRow
            If r <= 0 Then
                m_contextItem = Nothing
                Return
            End If
            Dim R0 As Row = LvValues.Rows(r)
            If R0 Is Nothing Then
                m_contextItem = Nothing
                Return
            End If
            DoUnselectAllValues()
            R0.Selected = True
            _ptDown = New Point(e.X, e.Y)
            m_contextItem = R0
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the LvVars handler there is no tooltip branch; with no pressed row any armed drag is
    ''' dropped.
    ''' </summary>
    Private Sub LvValues_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LvValues.MouseMove
        If (m_contextItem Is Nothing) Then
            _checkingDrag = False
            Return
        End If
        Dim r As Int32 = LvValues.MouseRow
        If _checkingDrag AndAlso r >= LvValues.Rows.Fixed Then
            If e.Button = MouseButtons.Left AndAlso LvValues.Rows(r).Selected Then
                If (Math.Abs(_ptDown.X - e.X) + Math.Abs(_ptDown.Y - e.Y)) > 5 Then
                    _startDrag = True    ' Distinguish programmatic drag
                    DoStartDragOnValues()
                    _startDrag = False
                    _checkingDrag = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drags a value row as a VariableValueItem with the Move effect; rows with an empty name cell
    ''' are not dragged.
    ''' </summary>
    Private Sub DoStartDragOnValues()
        Dim step_ As Integer
        Try
            step_ = 100
            If (m_contextItem Is Nothing) Then
                Return
            End If
            Dim sValue As String = DirectCast(m_contextItem.Item(0), String)
            Dim sDescription As String = DirectCast(m_contextItem.Item(1), String)
            If (String.IsNullOrEmpty(sValue)) Then
                Return
            End If
            LvValues.DoDragDrop(New VariableValueItem(sValue, sDescription), DragDropEffects.Move)
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Disarms any pending drag; a click on any header sorts by that column.
    ''' </summary>
    Private Sub LvValues_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LvValues.MouseUp
        _checkingDrag = False
        ' See if the mouse is over a header
        Dim hti As HitTestInfo = LvValues.HitTest(e.X, e.Y)

        If hti.Type = HitTestTypeEnum.ColumnHeader Then
            ' Sort by this column
            DoSortOnValues(hti.Column)
        End If
    End Sub

    ' Manage the sorting of columns
    Private Sub DoSortOnValues(ByVal columnIdx As Integer)
        ' Toggle it between sorting by ascending and descending
        Dim sortingOrder As SortFlags = SortFlags.None
        ' Direction cycles from unsorted to ascending, then alternates between descending and
        ' ascending.
        Select Case LvValues.Cols(columnIdx).Sort
            Case SortFlags.None
                sortingOrder = SortFlags.Ascending
            Case SortFlags.Ascending
                sortingOrder = SortFlags.Descending
            Case SortFlags.Descending
                sortingOrder = SortFlags.Ascending
        End Select
        LvValues.Sort(sortingOrder, columnIdx)
    End Sub


#End Region

#Region " CONTEXT MENU "

    ''' <summary>
    ''' Sets up the menu for the pressed row: no row cancels opening; Save To Snapshot and Save To
    ''' Clipboard stay on, Root Here only in watcher mode, value items only for non-group rows with
    ''' a non-empty path, and expand or collapse only on rows with children, according to their
    ''' current state.
    ''' </summary>
    Private Sub ctxMenu_Opening(sender As Object, e As CancelEventArgs) Handles ctxMenu.Opening
        If (m_contextItem Is Nothing) Then
            e.Cancel = True
            Return
        End If

        mnuCtxChangeValue.Enabled = False
        mnuCtxViewValue.Enabled = False
        mnuCtxInspectBytes.Enabled = False
        mnuCtxSaveToFile.Enabled = False
        mnuCtxSaveToSnapshot.Enabled = True
        mnuCtxSaveToClipboard.Enabled = True

        mnuCtxRootHere.Enabled = m_VarWatcherMode

        mnuCtxCollapse.Enabled = False
        mnuCtxExpand.Enabled = False

        Dim _type As String = TryCast(m_contextItem.UserData, String)
        If (_type = GroupTag) Then
            Return
        End If

        Dim fullVarText As String = GetCompleteVarText(m_contextItem)
        If (fullVarText = "") Then
            Return
        End If

        mnuCtxChangeValue.Enabled = True
        mnuCtxViewValue.Enabled = True
        mnuCtxInspectBytes.Enabled = True
        mnuCtxSaveToFile.Enabled = True

        If m_contextItem.Node.Children > 0 Then
            mnuCtxCollapse.Enabled = (Not m_contextItem.Node.Collapsed)
            mnuCtxExpand.Enabled = (Not m_contextItem.Node.Expanded)
        End If
    End Sub

    ''' <summary>
    ''' Edits the pressed row's value. With Shift held, the old value is written to a temp file, an
    ''' external editor process opens it, and the text is read back once the editor exits; otherwise
    ''' an input box prefilled with the old value is shown.
    ''' </summary>
    Private Sub mnuCtxChangeValue_Click(sender As Object, e As EventArgs) Handles mnuCtxChangeValue.Click
        If m_contextItem Is Nothing Then
            Exit Sub
        End If
        Dim step_ As Integer

        Try
            step_ = 10
            Dim varText As String = GetCompleteVarText(m_contextItem)

            step_ = 20
            Dim sOldValue As String = DirectCast(m_contextItem.Item(1), String)
            Dim sNewValue As String = ""

            If Not (WinUtility.IsShiftPressed) Then
                sNewValue = InputBox(varText & " = ",
                        "Enter a new variable value", sOldValue)
            Else
                step_ = 50
                Dim varDump As String = IO.Path.Combine(IO.Path.GetTempPath, "RDVariableDump.tmp")

                Dim textOut As System.IO.StreamWriter
                textOut = System.IO.File.CreateText(varDump)

                step_ = 60
                textOut.Write(sOldValue)
                textOut.Close()

                step_ = 70
                Process.Start("notepad.exe", varDump).WaitForExit()

                step_ = 80
                sNewValue = System.IO.File.ReadAllText(varDump)

                step_ = 90
                Kill(varDump)
            End If

            ' Unchanged or empty input cancels; a single space is how an empty string is set, so
            ' entering " " stores "".
            If (sNewValue = sOldValue) Then Exit Sub
            If (sNewValue = "") Then Exit Sub
            If (sNewValue = " ") Then
                sNewValue = ""
            End If

            ' The text is parsed as a value expression and evaluated against the type of the
            ' variable path, then assigned through the runtime environment; each step stops with a
            ' message on failure, before the grid is touched.
            Dim vExpNewValue As New SFMExp(sNewValue, E_EXP_TYPE.ValueExpression)
            Dim riRes As ResultItem = ResultItem.Ok
            step_ = 100
            Dim vExpVarRef As New SFMExp(varText, E_EXP_TYPE.Variable)
            step_ = 200
            Dim vartype As FMType = FBLVars.LookupVarRefType(vExpVarRef, m_SemEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 300
            Dim fvValue As FMValue = FBLExps.Eval(True, vExpNewValue, vartype, m_SemEnv, m_RunEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 350
            FBLVars.SetVal(vExpVarRef, fvValue, m_SemEnv, m_RunEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 360
            ' The cell shows the text as entered, highlighted, until the next refresh writes the
            ' formatted stored value.
            m_contextItem.Style = LvVars.Styles("HilightColor")
            step_ = 365
            m_contextItem.Item(1) = sNewValue

            step_ = 400
            ' Listeners hear of the change only after the runtime assignment succeeded.
            OnVarValueChanged(varText, sNewValue)

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    Private Sub mnuCtxSaveToFile_Click(sender As Object, e As EventArgs) Handles mnuCtxSaveToFile.Click
        OutputSelectedVariableToFile()
    End Sub

    Private Sub mnuCtxSaveToSnapshot_Click(sender As Object, e As EventArgs) Handles mnuCtxSaveToSnapshot.Click
        OutputSelectedVariableToSnapshot()
    End Sub

    Private Sub mnuCtxSaveToClipboard_Click(sender As Object, e As EventArgs) Handles mnuCtxSaveToClipboard.Click
        OutputSelectedVariableToClipboard()
    End Sub

    Private Sub mnuCtxLoadFromFile_Click(sender As Object, e As EventArgs) Handles mnuCtxLoadFromFile.Click
        InputSelectedVariableFromFile()
    End Sub

    Private Sub mnuCtxLoadFromSnapshot_Click(sender As Object, e As EventArgs) Handles mnuCtxLoadFromSnapshot.Click
        InputSelectedVariableFromSnapshot()
    End Sub

    Private Sub mnuCtxLoadFromClipboard_Click(sender As Object, e As EventArgs) Handles mnuCtxLoadFromClipboard.Click
        InputSelectedVariableFromClipboard()
    End Sub

    Private Sub mnuCtxRootHere_Click(sender As Object, e As EventArgs) Handles mnuCtxRootHere.Click
        ' The current Checked state is passed: True means a root is active and is removed; False
        ' means a root is made at the pressed row.
        MakeWatcherRootHere(mnuCtxRootHere.Checked)
    End Sub

    Private Sub mnuCtxViewValue_Click(sender As Object, e As EventArgs) Handles mnuCtxViewValue.Click
        OutputSelectedVariable(False, False)
    End Sub

    ''' <summary>
    ''' Shows the raw bytes of a base-type value in hexadecimal without leading zeros, so 10 shows
    ''' as "A", and copies the text to the clipboard. Non-base types are refused with a message.
    ''' </summary>
    Private Sub mnuCtxInspectBytes_Click(sender As Object, e As EventArgs) Handles mnuCtxInspectBytes.Click
        If (m_contextItem Is Nothing) Then
            Return
        End If
        Try
            Dim varText As String = GetCompleteVarText(m_contextItem)
            Dim strom As String = ""
            Dim riRes As ResultItem = ResultItem.Ok
            Dim vExpVarRef As New SFMExp(varText, E_EXP_TYPE.Variable)
            Dim vartype As FMType = FBLVars.LookupVarRefType(vExpVarRef, m_SemEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub
            If Not (vartype.IsBaseType) Then
                MsgBox("Inspect bytes is valid only for base values.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            Dim fvValue As FMValue = FBLExps.Eval(True, vExpVarRef, vartype, m_SemEnv, m_RunEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            Dim bA As Byte() = fvValue.Base().GetBytes()
            Dim maxLen As Integer
            For Each b As Byte In bA
                strom = VBNetUtility.StringUtil.ConcatWithSep(b.ToString("X"), strom, ", ")
                maxLen += 1
                ' The counter is checked after each byte is added, so up to 1025 bytes appear
                ' before the truncation note.
                If maxLen > 1024 Then
                    strom = strom & " ... (truncated 1Kbytes)"
                    Exit For
                End If
            Next

            ' A clipboard failure is ignored so the message box still shows.
            Try
                ClipboardUtility.SetClipboardTextThreadSafe(strom)
            Catch ex As Exception

            End Try
            MessageBox.Show(strom, "Bytes of [" & varText & "] (copied to clipboard)",
                                 MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)


        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Collapses the pressed node and every descendant with layout suspended, then refreshes the
    ''' grid once.
    ''' </summary>
    Private Sub mnuCtxCollapse_Click(sender As Object, e As EventArgs) Handles mnuCtxCollapse.Click
        If (m_contextItem Is Nothing) Then
            Return
        End If
        Try
            m_contextItem.Grid.SuspendLayout()
            m_contextItem.Grid.BeginInit()
            DoCollapseNode(m_contextItem.Node)
            m_contextItem.Grid.EndInit()
            m_contextItem.Grid.ResumeLayout()
            m_contextItem.Grid.Refresh()

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Expands the pressed node and every descendant with layout suspended, then refreshes the grid
    ''' once.
    ''' </summary>
    Private Sub mnuCtxExpand_Click(sender As Object, e As EventArgs) Handles mnuCtxExpand.Click
        If (m_contextItem Is Nothing) Then
            Return
        End If
        Try
            m_contextItem.Grid.SuspendLayout()
            m_contextItem.Grid.BeginInit()
            DoExpandNode(m_contextItem.Node)
            m_contextItem.Grid.EndInit()
            m_contextItem.Grid.ResumeLayout()
            m_contextItem.Grid.Refresh()
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

#End Region

#Region " OUTPUT VARIABLE "

    ' Temporary add node to existing row. After this method is called, existing row is no longer hidden, visible
    ' and formattable as any other node.
    ' Warning: this temporary node is not sorted. Should be called only internally during update.
    Private Function AddNodeToRow(ByVal lvItem As Row) As Row
        ' Inserts the new row right after the last row of lvItem's subtree, which makes it
        ' lvItem's last child: a node at row 5 whose descendants end at row 9 gets the new row at
        ' 10.
        Dim cellRange As CellRange = lvItem.Node.GetCellRange()
        Dim newRow As Row = lvItem.Grid.AddItem("", cellRange.BottomRow + 1)
        newRow.IsNode = True
        newRow.Node.Level = lvItem.Node.Level + 1
        ' Toggling Collapsed off and on reapplies the collapsed state so the new child is hidden
        ' like its siblings.
        If lvItem.Node.Collapsed Then
            lvItem.Node.Collapsed = False
            lvItem.Node.Collapsed = True
        End If
        Return newRow
    End Function

    ''' <summary>
    ''' Next row in tree order for QuickSearch: the first child when the node has children and is
    ''' expanded or onAllNodes is set, otherwise the next sibling, otherwise the parent's next
    ''' sibling, climbing further through DoFindNextOnVarsBacktrack. Nothing marks the end of the
    ''' tree.
    ''' </summary>
    Private Function DoFindNextOnVars(ByVal selectedItem As Row, ByVal onAllNodes As Boolean) As Row
        Try
            If (selectedItem Is Nothing) Then
                Return Nothing
            End If
            If selectedItem.Node.Children > 0 AndAlso (selectedItem.Node.Expanded Or onAllNodes) Then
                Dim cNode As Node = selectedItem.Node.GetNode(NodeTypeEnum.FirstChild)
                If (cNode IsNot Nothing) Then
                    Return (cNode.Row)
                End If
            Else
                Dim sNode As Node = selectedItem.Node.GetNode(NodeTypeEnum.NextSibling)
                If (sNode IsNot Nothing) Then
                    Return (sNode.Row)
                End If
                Dim pNode As Node = selectedItem.Node.GetNode(NodeTypeEnum.Parent)
                If (pNode IsNot Nothing) Then
                    sNode = pNode.GetNode(NodeTypeEnum.NextSibling)
                    If (sNode IsNot Nothing) Then
                        Return (sNode.Row)
                    Else
                        Return (DoFindNextOnVarsBacktrack(pNode))
                    End If
                End If
            End If
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Climbs one level per call until an ancestor has a next sibling and returns that sibling's
    ''' row; Nothing once the top is reached.
    ''' </summary>
    Private Function DoFindNextOnVarsBacktrack(ByVal selectedNode As Node) As Row
        Try
            If (selectedNode Is Nothing) Then
                Return Nothing
            End If

            Dim pNode As Node = selectedNode.GetNode(NodeTypeEnum.Parent)
            If (pNode IsNot Nothing) Then
                Dim sNode As Node = pNode.GetNode(NodeTypeEnum.NextSibling)
                If (sNode IsNot Nothing) Then
                    Return (sNode.Row)
                Else
                    Return (DoFindNextOnVarsBacktrack(pNode))
                End If
            End If
        Catch ex As Exception
            VBNetUtility.ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Expands every node row in order and stops once more than 10 seconds have passed, leaving the
    ''' remaining rows as they were.
    ''' </summary>
    Private Sub DoExpandAllVars()
        Try
            LvVars.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor
            Dim StartTime As Date = Date.Now

            For ix As Integer = 1 To LvVars.Rows.Count - 1
                Dim rx As Row = LvVars.Rows(ix)
                If rx.Node Is Nothing Then
                    Continue For
                End If
                rx.Node.Expanded = True
                ' DateDiff counts whole seconds, so the loop stops at the first row after the
                ' count goes past 10.
                If (Not DateDiff(DateInterval.Second, StartTime, Date.Now) <= 10) Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvVars.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Collapses every node row with no time limit.
    ''' </summary>
    Private Sub DoCollapseAllVars()
        Try
            LvVars.SuspendLayout()

            Me.Cursor = Cursors.WaitCursor

            For ix As Integer = 1 To LvVars.Rows.Count - 1
                Dim rx As Row = LvVars.Rows(ix)
                If rx.Node Is Nothing Then
                    Continue For
                End If
                rx.Node.Expanded = False
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvVars.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Selects every data row, skipping header row 0.
    ''' </summary>
    Private Sub DoSelectAllVars()
        Try
            LvVars.SuspendLayout()

            Me.Cursor = Cursors.WaitCursor

            For ix As Integer = 1 To LvVars.Rows.Count - 1
                Dim rx As Row = LvVars.Rows(ix)
                rx.Selected = True
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvVars.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Clears selection on every data row; used before a search and before a mouse press selects
    ''' one row.
    ''' </summary>
    Private Sub DoUnselectAllVars()
        Try
            LvVars.SuspendLayout()

            Me.Cursor = Cursors.WaitCursor

            For ix As Integer = 1 To LvVars.Rows.Count - 1
                Dim rx As Row = LvVars.Rows(ix)
                rx.Selected = False
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvVars.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Empties the variables grid down to its header row and does nothing while the control is
    ''' disposing. Off the grid's thread it queues Clear, which empties both grids, and returns
    ''' before that runs. The row tables are not touched here; InitForVarWatcher and ResetVarWatcher
    ''' replace them right after calling it.
    ''' </summary>
    Public Sub ClearVars()
        If IsClosing() Then
            Exit Sub
        End If
        If (LvVars.InvokeRequired) Then
            Dim d As New _delegateClearVars(AddressOf Clear)
            LvVars.BeginInvoke(d)
            Exit Sub
        End If
        If (LvVars.IsDisposed()) Then
            Exit Sub
        End If
        Try
            Me.SuspendLayout()
            LvVars.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor
            ' A row count of 1 keeps only the header row.
            LvVars.Rows.Count = 1
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvVars.ResumeLayout()
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '--

    Private Sub DoSelectAllValues()
        Try
            LvValues.SuspendLayout()

            Me.Cursor = Cursors.WaitCursor

            For ix As Integer = 1 To LvValues.Rows.Count - 1
                Dim rx As Row = LvValues.Rows(ix)
                rx.Selected = True
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvValues.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Clears selection on every data row of the values grid; called before a press selects one row
    ''' and at the start of a search.
    ''' </summary>
    Private Sub DoUnselectAllValues()
        Try
            LvValues.SuspendLayout()

            Me.Cursor = Cursors.WaitCursor

            For ix As Integer = 1 To LvValues.Rows.Count - 1
                Dim rx As Row = LvValues.Rows(ix)
                rx.Selected = False
            Next
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvValues.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Same as ClearVars for the values grid, including queueing Clear when called off the grid's
    ''' thread.
    ''' </summary>
    Public Sub ClearValues()

        If IsClosing() Then
            Exit Sub
        End If
        If (LvValues.InvokeRequired) Then
            Dim d As New _delegateClearValues(AddressOf Clear)
            LvValues.BeginInvoke(d)
            Exit Sub
        End If
        If (LvValues.IsDisposed()) Then
            Exit Sub
        End If
        Try
            Me.SuspendLayout()
            LvValues.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor
            LvValues.Rows.Count = 1
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        Finally
            LvValues.ResumeLayout()
            Me.ResumeLayout()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' True when the control is disposed or disposing; the clear methods skip their work then.
    ''' </summary>
    Private Function IsClosing() As Boolean
        If (Me.IsDisposed OrElse Me.Disposing) Then
            Return (True)
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' Zero-based child lookup by walking siblings; callers must pass an index below the child
    ''' count, since a missing sibling would be dereferenced. UpdateItemValue calls it only when
    ''' Children exceeds idx.
    ''' </summary>
    Private Function GetChildRowAtIndex(ByVal lvItem As Row, ByVal idx As Integer) As Row
        Dim vNode As Node = lvItem.Node.GetNode(NodeTypeEnum.FirstChild)
        While (idx > 0)
            vNode = vNode.GetNode(NodeTypeEnum.NextSibling)
            idx -= 1
        End While
        Return (vNode.Row)
    End Function

    ''' <summary>
    ''' Deletes every row below lvItem within its subtree, keeping lvItem: a row 5 whose subtree
    ''' ends at row 9 loses 4 rows starting at 6. An Index of -1 means the row is not in a grid.
    ''' </summary>
    Private Sub RemoveAllChildren(ByVal lvItem As Row)
        If lvItem Is Nothing Then
            Return
        End If
        If (Not lvItem.IsNode) Then
            Return
        End If
        If lvItem.Index = -1 Then
            Return
        End If

        If (lvItem.Node Is Nothing) Then
            Return
        End If

        Dim nRCRange As CellRange = lvItem.Node.GetCellRange()
        lvItem.Grid.Rows.RemoveRange(nRCRange.TopRow + 1, nRCRange.BottomRow - nRCRange.TopRow)
    End Sub

    ''' <summary>
    ''' Expands n and, recursively, every descendant that has children; leaf nodes are left alone.
    ''' </summary>
    Private Sub DoExpandNode(ByVal n As Node)
        If (n Is Nothing) Then
            Return
        End If

        If (n.Children <= 0) Then
            Return
        End If

        n.Expanded = True
        Dim cx As Node = n.GetNode(NodeTypeEnum.FirstChild)
        Do While cx IsNot Nothing
            DoExpandNode(cx)
            cx = cx.GetNode(NodeTypeEnum.NextSibling)
        Loop
    End Sub

    ''' <summary>
    ''' Collapses n and, recursively, every descendant that has children; leaf nodes are left alone.
    ''' </summary>
    Private Sub DoCollapseNode(ByVal n As Node)
        If (n Is Nothing) Then
            Return
        End If

        If (n.Children <= 0) Then
            Return
        End If

        n.Collapsed = True
        Dim cx As Node = n.GetNode(NodeTypeEnum.FirstChild)
        Do While cx IsNot Nothing
            DoCollapseNode(cx)
            cx = cx.GetNode(NodeTypeEnum.NextSibling)
        Loop
    End Sub

    ''' <summary>
    ''' Shows or stores the full value of the pressed row's path: evaluates the path in the runtime
    ''' environment, then copies it to the clipboard, exports lists as CSV, opens HTML-like text in
    ''' a separate browser process, or shows the text in a message box, an external editor with
    ''' Shift held, or a save dialog.
    ''' </summary>
    Private Sub OutputSelectedVariable(ByVal DumpToFile As Boolean, ByVal DumpToClipboard As Boolean)
        If m_contextItem Is Nothing Then
            Exit Sub
        End If

        Dim step_ As Integer

        Try
            step_ = 10
            Dim varText As String = GetCompleteVarText(m_contextItem)
            Dim varValue As String = DirectCast(m_contextItem.Item(1), String)

            step_ = 20
            Dim riRes As ResultItem = ResultItem.Ok
            Dim vExpVarRef As New SFMExp(varText, E_EXP_TYPE.Variable)
            Dim varType As FMType = FBLVars.LookupVarRefType(vExpVarRef, m_SemEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 30
            Dim fvValue As FMValue = FBLExps.Eval(True, vExpVarRef, varType, m_SemEnv, m_RunEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 35
            ' Clipboard export uses the value's ToString without further formatting.
            If (DumpToClipboard) Then
                Dim sDump As String = fvValue.ToString
                ClipboardUtility.SetClipboardTextThreadSafe(sDump)
                Exit Sub
            End If
            step_ = 40
            ' Lists of base or structure elements become a table separated by " ; " with an index
            ' column; for structure fields A and B the header is "LIST IDX ; A ; B" and rows look
            ' like "0 ; 1 ; x". Unknown or other element types use the generic text.
            If fvValue.IsListType Then
                'dump list onto csv
                'first header row
                Dim sListElementTypeName As String = fvValue.List.ItemListTypeName
                Dim itemType As FMType = m_SemEnv.LookupType(sListElementTypeName)
                If (itemType Is Nothing) Then
                    GoTo dump_generic
                End If

                Dim sb As New Text.StringBuilder
                If (itemType.IsBaseType) Then

                    'add scalar type value column
                    sb.Append("LIST IDX ; Values as " & sListElementTypeName & vbCrLf)
                ElseIf (itemType.isStructure = True) Then

                    sb.Append("LIST IDX")
                    step_ = 50
                    Dim fields As String() = m_SemEnv.LookupFieldNames(sListElementTypeName)
                    For Each oFMField As String In fields
                        'add field name as sub column
                        sb.Append(" ; " & oFMField)
                    Next
                    sb.Append(vbCrLf)
                Else
                    GoTo dump_generic
                End If

                Dim idx As Integer = 0
                step_ = 60
                For Each FV As FMValue In fvValue.List.AllValues
                    sb.Append(CStr(idx))
                    If (itemType.IsBaseType) Then

                        sb.Append(" ; " & FV.ToString)

                    ElseIf (itemType.isStructure = True) Then

                        Dim fields As String() = m_SemEnv.LookupFieldNames(sListElementTypeName)
                        For Each oFMField As String In fields
                            'get generic type for field
                            sb.Append(" ; " & FV.Structure.FieldValue(oFMField).ToString)
                        Next
                    End If
                    sb.Append(vbCrLf)
                    idx += 1
                Next

                step_ = 65
                InteropUtility.GarbageCollect2()
                varValue = sb.ToString

                If (DumpToFile) Then
                    GoTo dump_toFile
                End If

                step_ = 70
                ' The CSV text is written to a temp file given a csv extension and handed to the
                ' shell to open.
                Dim file As String = VBNetUtility.ChangeExt(System.IO.Path.GetTempFileName(), "csv")
                System.IO.File.WriteAllText(file, varValue)
                ShellUtility.ShellOpen_LoadDocument(file)
                Exit Sub

            ElseIf (fvValue.IsBaseType(TypeRD.E_BASETYPE.Text)) Then

                ' The HTML test looks at the cell text, but the file gets the full value. It is
                ' skipped for Save to File, which goes through the save dialog. Text containing
                ' "<html>" is saved as .htm, other HTML-like text as .xml.
                If (Not DumpToFile AndAlso VBNetUtility.IsHTMLText(varValue)) Then

                    varValue = fvValue.ToString
                    Dim ext As String = "xml"
                    If (varValue.Contains("<html>")) Then
                        ext = "htm"
                    End If
                    Dim varDump As String = IO.Path.Combine(IO.Path.GetTempPath, "RDVariableDump." & ext)
                    Dim textOut As System.IO.StreamWriter
                    textOut = System.IO.File.CreateText(varDump)

                    textOut.Write(varValue)
                    textOut.Close()
                    Process.Start("iexplore.exe", varDump)
                    Exit Sub
                Else
                    If Not (DumpToFile) Then
                        'continue with normal post-processing
                        GoTo dump_generic
                    End If
                End If
            End If

' Generic path: the value's text, with an empty value shown as "(empty)".
dump_generic:
            step_ = 80
            varValue = fvValue.ToString()

            If (varValue = "") Then
                varValue = "(empty)"
            End If

            If (DumpToFile) Then
                GoTo dump_toFile
            End If

            'dump_to_screen
            If Not (WinUtility.IsShiftPressed) Then
                ' Without Shift the text is copied to the clipboard, ignoring clipboard errors,
                ' and shown in a message box.
                Try
                    ClipboardUtility.SetClipboardTextThreadSafe(varValue)
                Catch

                End Try
                step_ = 90
                MessageBox.Show(varValue, "Value of [" & varText & "] (copied to clipboard)",
                                MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else
                step_ = 100
                ' With Shift the text goes to a fixed temp file, also used by Change Value, and
                ' this call waits until the editor process exits.
                Dim varDump As String = IO.Path.Combine(IO.Path.GetTempPath, "RDVariableDump.tmp")

                Dim textOut As IO.StreamWriter
                textOut = IO.File.CreateText(varDump)

                step_ = 110
                textOut.Write(varValue)
                textOut.Close()

                step_ = 120
                Process.Start("notepad.exe", varDump).WaitForExit()
                Exit Sub
            End If

' The save dialog suggests a name derived from the path by StringVariabilize; cancelling writes
' nothing.
dump_toFile:
            Dim saveFileDialog As New SaveFileDialog
            step_ = 300
            saveFileDialog.FileName = VBNetUtility.StringUtil.StringVariabilize(varText)
            saveFileDialog.DefaultExt = "txt"
            saveFileDialog.Filter = "Output to Text File (*.txt)|*.txt|All Files (*.*)|*.*"
            saveFileDialog.OverwritePrompt = True
            saveFileDialog.Title = "Save content of variable [" & varText & "]"
            step_ = 310
            Dim dResult As DialogResult = saveFileDialog.ShowDialog()
            If Not (dResult = DialogResult.OK) Then
                Exit Sub
            End If

            Dim fName As String = saveFileDialog.FileName
            step_ = 320
            System.IO.File.WriteAllText(fName, varValue)
            MessageBox.Show("Content of [" & varText & "] saved to " & fName, "Variable Watcher",
                                        MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Exit Sub

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Saves an XML snapshot of the pressed row's root variable, or of its listed children when it
    ''' has no root, to a file chosen by the user.
    ''' </summary>
    Private Sub OutputSelectedVariableToSnapshot()
        If m_contextItem Is Nothing Then
            Exit Sub
        End If

        Dim step_ As Integer
        Try
            Dim varText As String = String.Empty

            step_ = 10
            Dim rvarText As String = GetRootVarText(m_contextItem)
            varText = rvarText

            ' Group rows and rows under element rows have no root; the comma list of first-level
            ' child names is used instead and the row text names the file. Example: group "Inputs"
            ' holding A and B snapshots "A,B" under the name "Inputs".
            If (rvarText = "") Then
                rvarText = GetFirstLevelVarText(m_contextItem)
                varText = CStr(m_contextItem.Item(0))
            End If

            If (String.IsNullOrEmpty(rvarText)) Then
                MessageBox.Show("No variable selected", "Variable Watcher",
                                   MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            step_ = 50
            InteropUtility.GarbageCollect2()

            step_ = 100
            Dim node As XmlNode
            Dim noData As Boolean
            ' save snapshot of first level variables who contains rvarText as first part of the path
            node = BLFMRuntimeEnv.GetVarsToXml(XMLConst.XMLGeneric.VARS, m_RunEnv, rvarText, "", True, noData)
            step_ = 105
            ' An empty result is reported and nothing is saved.
            If (noData) Then
                MessageBox.Show("Snapshot of [" & varText & "] produced no data.", "Variable Watcher",
                                 MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim nodeS As String = ""
            Try
                step_ = 110
                ' If OuterXml throws, the whole owner document is written to a temp file without
                ' an XML declaration, read back, and the temp file deleted.
                nodeS = node.OuterXml
            Catch ex As Exception
                VBNetUtility.RD_DEBUG("Exception: " & ex.Message)
                Dim file As String = IO.Path.GetTempFileName
                Dim settings As New XmlWriterSettings() With {.OmitXmlDeclaration = True}
                Using writer As XmlWriter = XmlWriter.Create(file, settings)
                    step_ = 120
                    node.OwnerDocument.Save(writer)
                End Using

                step_ = 130
                nodeS = IO.File.ReadAllText(file)
                step_ = 140
                IO.File.Delete(file)

            End Try

            Dim saveFileDialog As New SaveFileDialog
            step_ = 200
            saveFileDialog.FileName = VBNetUtility.StringUtil.StringVariabilize(varText)
            saveFileDialog.DefaultExt = "xml"
            saveFileDialog.Filter = "Output to Text File (*.xml)|*.xml|All Files (*.*)|*.*"
            saveFileDialog.OverwritePrompt = True
            saveFileDialog.Title = "Save snapshot of variable [" & varText & "]"
            step_ = 210
            Dim dResult As DialogResult = saveFileDialog.ShowDialog()
            If Not (dResult = DialogResult.OK) Then
                Exit Sub
            End If

            Dim fName As String = saveFileDialog.FileName
            step_ = 220
            System.IO.File.WriteAllText(fName, nodeS)
            MessageBox.Show("Snapshot of [" & varText & "] saved to " & fName, "Variable Watcher",
                                        MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

            nodeS = ""
            InteropUtility.GarbageCollect2()

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    Private Sub OutputSelectedVariableToClipboard()
        OutputSelectedVariable(False, True)
    End Sub

    Private Sub OutputSelectedVariableToFile()
        OutputSelectedVariable(True, False)
    End Sub

#End Region

#Region " INPUT VARIABLE "

    ''' <summary>
    ''' Assigns clipboard text to the pressed row's path by the same parse, evaluate and assign
    ''' steps as Change Value, but without the single-space rule and without raising
    ''' VarValueChanged. An empty clipboard is refused.
    ''' </summary>
    Private Sub InputSelectedVariableFromClipboard()
        If m_contextItem Is Nothing Then
            Exit Sub
        End If

        Dim step_ As Integer
        Try
            step_ = 10
            Dim varText As String = GetCompleteVarText(m_contextItem)

            step_ = 20
            Dim oldValue As String = DirectCast(m_contextItem.Item(1), String)

            step_ = 30
            Dim newValue As String = ClipboardUtility.GetClipboardText

            step_ = 40
            If newValue = "" Then
                MessageBox.Show("Clipboard has no data to import.", "Variable Watcher",
                                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If


            Dim vExpNewValue As New SFMExp(newValue, E_EXP_TYPE.ValueExpression)
            Dim riRes As ResultItem = ResultItem.Ok
            step_ = 100
            Dim vExpVarRef As New SFMExp(varText, E_EXP_TYPE.Variable)
            step_ = 200
            Dim vartype As FMType = FBLVars.LookupVarRefType(vExpVarRef, m_SemEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 300
            Dim fvValue As FMValue = FBLExps.Eval(True, vExpNewValue, vartype, m_SemEnv, m_RunEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 350
            FBLVars.SetVal(vExpVarRef, fvValue, m_SemEnv, m_RunEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            step_ = 360
            m_contextItem.Style = LvVars.Styles("HilightColor")
            step_ = 365
            m_contextItem.Item(1) = newValue

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads a snapshot file into the root variable, or listed children, of the pressed row. The
    ''' path type is resolved before the dialog, so unknown paths fail without asking for a file.
    ''' </summary>
    Private Sub InputSelectedVariableFromSnapshot()
        If m_contextItem Is Nothing Then
            Exit Sub
        End If

        Dim step_ As Integer
        Try

            Dim varText As String = String.Empty

            step_ = 10
            Dim rvarText As String = GetRootVarText(m_contextItem)
            varText = rvarText

            If (rvarText = "") Then
                rvarText = GetFirstLevelVarText(m_contextItem)
                varText = CStr(m_contextItem.Item(0))
            End If

            step_ = 20
            If (rvarText = "") Then
                MessageBox.Show("No variable selected", "Variable Watcher",
                                   MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            step_ = 30
            Dim vExpVarRef As New SFMExp(rvarText, E_EXP_TYPE.Variable)
            Dim riRes As ResultItem = ResultItem.Ok

            step_ = 40
            Dim vartype As FMType = FBLVars.LookupVarRefType(vExpVarRef, m_SemEnv, riRes)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            Dim openFileDialog As New OpenFileDialog
            step_ = 50
            openFileDialog.FileName = VBNetUtility.StringUtil.StringVariabilize(varText)
            openFileDialog.DefaultExt = "xml"
            openFileDialog.Filter = "Snapshot File (*.xml)|*.xml|All Files (*.*)|*.*"
            openFileDialog.Title = "Load snapshot to variable [" & varText & "]"
            step_ = 55
            Dim dResult As DialogResult = openFileDialog.ShowDialog()
            If Not (dResult = DialogResult.OK) Then
                Exit Sub
            End If

            Dim fName As String = openFileDialog.FileName
            step_ = 60
            Dim fileContent As String = System.IO.File.ReadAllText(fName)

            step_ = 70
            Dim noData As Boolean
            riRes = BLFMRuntimeEnv.SetVarsFromXml(XMLConst.XMLGeneric.VARS, fileContent, m_SemEnv, m_RunEnv, varText, "", noData)
            If (riRes.IsFail) Then MessageBox.Show(riRes.Msg) : Exit Sub

            If (noData) Then
                MessageBox.Show("Snapshot has no data to import for this variable", "Variable Watcher",
                                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            MessageBox.Show("Snapshot of [" & varText & "] loaded from " & fName, "Variable Watcher",
                                        MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

            step_ = 100
            ' Only the row whose name equals varText is redrawn; a group or other name missing
            ' from m_VarTable leaves the grid unchanged until the next refresh.
            RefreshVariableByName(varText)

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    Private Sub InputSelectedVariableFromFile()
        If m_contextItem Is Nothing Then
            Exit Sub
        End If

        Dim step_ As Integer
        Try
            Dim varText As String = String.Empty

            step_ = 10
            Dim rvarText As String = GetRootVarText(m_contextItem)
            varText = rvarText

            If (rvarText = "") Then
                rvarText = GetFirstLevelVarText(m_contextItem)
                varText = CStr(m_contextItem.Item(0))
            End If

            If (String.IsNullOrEmpty(rvarText)) Then
                MessageBox.Show("No variable selected", "Variable Watcher",
                                   MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            MsgBox("Not yet implemented. Call Engineering.", MsgBoxStyle.OkOnly)

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

#End Region

#Region " Root Here "

    ''' <summary>
    ''' Icons by key with case-insensitive lookup; ReadOnly, so only the constructor fills it.
    ''' </summary>
    Private ReadOnly m_CachedIcons As Dictionary(Of String, Image)


    ''' <summary>
    ''' Roots or unroots the watcher. Flag True restores the full cached variable set; False narrows
    ''' the watcher to the pressed variable, or to every variable of the pressed group, and
    ''' remembers the kept names in m_RootedVars.
    ''' </summary>
    Private Sub MakeWatcherRootHere(ByVal Flag As Boolean)

        Dim step_ As Integer
        Try
            Dim vList As New ArrayList
            If (Flag) Then
                'Root To false = Unroot => Restore variable watching on entire dataset
                mnuCtxRootHere.Checked = False
                m_RootHereMode = False

                ' The cached list is used whole; m_RootHereMode is already False, so
                ' UpdateVarWatcher lets every name through.
                vList.AddRange(m_CachedVars)

                ResetVarWatcher(vList)

            Else
                If (m_contextItem Is Nothing) Then
                    Exit Sub
                End If
                'Root -> Change the dataset with var root ones
                step_ = 10
                Dim rootname As String = GetCompleteVarText(m_contextItem)
                'when we are in grouping mode itemText returns an empty string
                If (rootname = "") Then
                    ' Group rows give an empty path, so UserData, which is GroupTag, becomes the
                    ' root name and selects the group branch below.
                    rootname = TryCast(m_contextItem.UserData, String)
                End If
                If (rootname = "") Then
                    Exit Sub
                End If

                ' m_VarList is copied before ResetVarWatcher clears it. RefreshAll rebuilds from
                ' the copy only while the root is active.
                m_CachedVars.Clear()
                ' The copy is taken before ResetVarWatcher empties m_VarList.
                For Each oVar As FMVar In m_VarList.Values
                    m_CachedVars.Add(oVar)
                Next

                m_RootedVars.Clear()

                ' Group root: each child whose path is a known variable name is kept, so a group
                ' holding "A" and "B" roots both.
                If (rootname = GroupTag) Then
                    'when we are in grouping mode itemText returns an empty string
                    If (m_contextItem.Node.Children > 0) Then
                        Dim xx As Node = m_contextItem.Node.GetNode(NodeTypeEnum.FirstChild)
                        Do While xx IsNot Nothing
                            rootname = GetCompleteVarText(xx.Row)
                            If (m_VarList.ContainsKey(rootname)) Then
                                vList.Add(m_VarList.Item(rootname))
                                m_RootedVars.Add(rootname)
                            End If
                            xx = xx.GetNode(NodeTypeEnum.NextSibling)
                        Loop
                    End If
                Else
                    ' Only top-level variables can be roots; a field path such as "Order.Qty" is
                    ' not a key and gets a message.
                    If (Not m_VarList.ContainsKey(rootname)) Then
                        MsgBox("This variable is not defined: " & rootname, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Variable Watcher")
                        Exit Sub
                    End If
                    Dim oVar As FMVar = m_VarList.Item(rootname)
                    If (m_VarList.ContainsKey(rootname)) Then
                        vList.Add(m_VarList.Item(rootname))
                        m_RootedVars.Add(rootname)
                    End If
                End If

                ' When nothing was kept, mode and menu stay unchanged, though the cached copy has
                ' already been replaced.
                If (vList.Count = 0) Then
                    Exit Sub
                End If
                mnuCtxRootHere.Checked = True
                m_RootHereMode = True

                ResetVarWatcher(vList)

            End If
        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prompts for a new list display limit; an entry that converts to 0 or equals the current
    ''' limit is ignored, otherwise the limit is set and RefreshAll rebuilds the tree so every list
    ''' uses it.
    ''' </summary>
    Private Sub mnuCtxArrayViewLimit_Click(sender As Object, e As EventArgs) Handles mnuCtxArrayViewLimit.Click
        Dim sReply As String = ""
        Try
            sReply = InputBox("Please enter new limit for array display", "Array display limit", CStr(MAX_LIST_COUNT))
            If (VBNetUtility.CSafeInt(sReply) = 0) Then Exit Sub
            If (VBNetUtility.CSafeInt(sReply) = MAX_LIST_COUNT) Then Exit Sub
            MAX_LIST_COUNT = VBNetUtility.CSafeInt(sReply)
            Me.RefreshAll()

        Catch ex As Exception
            VBNetUtility.ErrHandler(ex, "")
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' On load, resets the visual style of both grids and paints their background and empty area
    ''' with the system window color.
    ''' </summary>
    Private Sub ucVars_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Non usare LvVars.HighlightStyle = 1: il controllo diventa grigio se non ha il focus
        LvVars.ResetVisualStyle()
        LvValues.ResetVisualStyle()

        LvVars.BackColor = SystemColors.Window
        LvVars.Styles.Normal.BackColor = SystemColors.Window
        LvVars.Styles.EmptyArea.BackColor = SystemColors.Window
        LvVars.Styles.EmptyArea.Border.Color = SystemColors.Window
        LvValues.BackColor = SystemColors.Window
        LvValues.Styles.Normal.BackColor = SystemColors.Window
        LvValues.Styles.EmptyArea.BackColor = SystemColors.Window
        LvValues.Styles.EmptyArea.Border.Color = SystemColors.Window
    End Sub


End Class
