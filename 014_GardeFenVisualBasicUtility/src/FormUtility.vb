' Helpers for Windows Forms combo boxes, tree views, list views and enabling controls. Combo boxes
' hold ComboItem entries built from enum values through GetDescriptionFromEnum, and the select,
' remove and read helpers accept either such items or raw enum values. The tree helpers flatten a
' TreeView into a depth-first list with CollectAllTreeNodes and scan that list on each call.
' WindowWrapper turns raw window handles into dialog owners.
Imports System.Reflection
Imports System.ComponentModel

Public Module FormUtility

    ''' <summary>
    ''' Values with the high bit set are OLE system-color references, which ColorTranslator.FromOle
    ''' resolves to the current system color.
    ''' </summary>
    Private Const GrayOff As Integer = &H80000005
    Private Const GrayOn As Integer = &H80000011
    Private Const GrayLight As Integer = &HE0E0E0

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1034:NestedTypesShouldNotBeVisible")> _
    Public Class ComboItem
        Private m_label As String
        Private m_value As Object

        Public Sub New(ByVal label As String, ByVal value As Object)
            m_label = label
            m_value = value
        End Sub

        Public Property Label() As String
            Get
                Return m_label
            End Get
            Set(ByVal value As String)
                m_label = value
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                m_value = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_label
        End Function
    End Class

    Public Sub PopulateComboWithEnum(ByRef cmb As ComboBox, ByVal oEnumType As Type)
        ' Clearing first means repeated calls replace the items rather than append to them. Each
        ' label comes from the value's description or member name.
        cmb.Items.Clear()
        For Each oEnumValue As [Enum] In [Enum].GetValues(oEnumType)
            cmb.Items.Add(New ComboItem(GetDescriptionFromEnum(oEnumValue), oEnumValue))
        Next
    End Sub

    Public Sub SetComboTextWithSelection(ByVal cmb As ComboBox, ByVal value As String)
        If value Is Nothing Then value = ""
        For Each o As Object In cmb.Items
            ' CompareMethod.Text makes the match case-insensitive, so value "red" selects an item
            ' labelled "Red"; the first match wins.
            If StrComp(value, o.ToString(), CompareMethod.Text) = 0 Then
                cmb.SelectedItem = o
                Return
            End If
        Next

        ' A DropDownList cannot show text that is not an item, so the missing value is added as a
        ' plain string item and selected. Other styles just take the text.
        If cmb.DropDownStyle = ComboBoxStyle.DropDownList Then
            cmb.Items.Add(value)
            cmb.SelectedItem = value
        Else
            cmb.Text = value
        End If
    End Sub

    Public Sub RemoveEnumValueFromCombo(ByVal cmb As ComboBox, ByVal oEnumValue As [Enum])
        For Each o As Object In cmb.Items
            If TypeOf (o) Is ComboItem Then
                ' Exit For is required because removing from Items while the For Each is still
                ' enumerating it would break the enumeration. Only the first equal item is
                ' removed.
                If DirectCast(o, ComboItem).Value.Equals(oEnumValue) Then
                    cmb.Items.Remove(o)
                    Exit For
                End If
            Else
                If o.Equals(oEnumValue) Then
                    cmb.Items.Remove(o)
                    Exit For
                End If
            End If
        Next
    End Sub

    Public Sub FillComboFromArray(ByVal cmb As ComboBox, ByVal values As String())
        cmb.Items.Clear()
        For Each value As String In values
            cmb.Items.Add(value)
        Next
    End Sub

    Public Sub SelectComboByEnumValue(ByVal cmb As ComboBox, ByVal enumValue As Object)
        For Each o As Object In cmb.Items
            If TypeOf (o) Is ComboItem Then
                ' Equals on a boxed enum also compares the type, so passing the Integer 1 does not
                ' match an enum member whose value is 1.
                If DirectCast(o, ComboItem).Value.Equals(enumValue) Then
                    cmb.SelectedItem = o
                    Exit Sub
                End If
            Else
                If o.Equals(enumValue) Then
                    cmb.SelectedItem = o
                    Exit Sub
                End If
            End If
        Next
        ' No match clears the selection rather than leaving the previous one.
        cmb.SelectedItem = Nothing
    End Sub

    ''' <summary>
    ''' Returns eDefault when nothing is selected. Otherwise the selected item, or the Value of a
    ''' ComboItem, is cast to Enum, which throws for a plain string item such as one added by
    ''' SetComboTextWithSelection.
    ''' </summary>
    Public Function GetComboSelectedEnum(ByVal cmb As ComboBox, ByVal eDefault As [Enum]) As [Enum]
        If cmb.SelectedItem Is Nothing Then
            Return eDefault
        ElseIf TypeOf (cmb.SelectedItem) Is ComboItem Then
            Return DirectCast(DirectCast(cmb.SelectedItem, ComboItem).Value, [Enum])
        Else
            Return DirectCast(cmb.SelectedItem, [Enum])
        End If
    End Function

    ''' <summary>
    ''' Lets a raw window handle be passed where an IWin32Window owner is expected, as in ShowDialog
    ''' or MessageBox.Show.
    ''' </summary>
    Private Class WindowWrapper
        Implements IWin32Window
        ''' <summary>创建具有指定句柄的包装器。</summary>
        Public Sub New(ByVal handle As IntPtr)
            _hwnd = handle
        End Sub

        Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
            Get
                Return _hwnd
            End Get
        End Property

        Private _hwnd As IntPtr
    End Class

    Public Function GetTopWin32Window() As IWin32Window
        ' The window at the top of the desktop's child Z order may belong to another process.
        Dim h As IntPtr = GetTopWindow(GetDesktopWindow())
        Return New WindowWrapper(h)
    End Function

    Public Function GetTopForegroundWin32Window() As IWin32Window
        Dim h As IntPtr = GetForegroundWindow()
        Return New WindowWrapper(h)
    End Function

    Public Sub ShowHelpDialog(ByVal caption As String, ByVal content As String, Optional ByVal width As Integer = 0, Optional ByVal height As Integer = 0)

        Try
10:         Dim r As New RichTextBox()
            r.Dock = DockStyle.Fill
            r.Text = content
            r.ReadOnly = True
20:         Dim f As New Form()
            f.StartPosition = FormStartPosition.CenterParent
            f.FormBorderStyle = FormBorderStyle.SizableToolWindow
            ' Both sizes must be positive to be used; width 800 with height 0 falls back to 640 by
            ' 480.
            If (width > 0 AndAlso height > 0) Then
                f.Size = New Size(width, height)
            Else
                f.Size = New Size(640, 480)
            End If
30:         f.Text = caption
            f.Controls.Add(r)
40:         f.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' along with the RichTextBox it contains.
            f.Dispose()
        Catch ex As Exception
            ErrHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' 选择树结点ITreeView结点
    ''' </summary>
    Public Function SelectTreeNodeByText(ByVal Tree As TreeView, ByVal text As String) As Boolean
        Dim AllNodes As ArrayList = CollectAllTreeNodes(Tree)
        ' Nodes are scanned in depth-first order with an exact, case-sensitive comparison, so the
        ' first matching node wins.
        For Each Node As TreeNode In AllNodes
            If Node.Text = text Then
                Tree.SelectedNode = Node
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 获取树型控件的所有结点
    ''' </summary>
    ''' <param name="Tree">Tree</param>
    ''' <returns>返回树型控件的所有结点</returns>
    Public Function CollectAllTreeNodes(ByVal Tree As TreeView) As ArrayList
        Dim AllNodes As ArrayList
        ' GetNodeCount(True) counts every descendant, so the list is sized once for the whole
        ' tree.
        AllNodes = New ArrayList(Tree.GetNodeCount(True))
        For Each RootNode As TreeNode In Tree.Nodes
            AllNodes.Add(RootNode)
            ' Each root is added before its descendants, giving pre-order: a parent always
            ' precedes its children.
            CollectSubNodes(RootNode, AllNodes)
        Next
        Return AllNodes
    End Function

    ''' <summary>
    ''' 获取子结点
    ''' </summary>
    ''' <param name="RootNode">父(根)结点</param>
    ''' <returns>返回所有子结点-ArrayList</returns>
    Public Function CollectChildTreeNodes(ByVal RootNode As TreeNode) As ArrayList
        Dim AllNodes As ArrayList
        AllNodes = New ArrayList(RootNode.GetNodeCount(True))
        ' The starting node itself is not included, only its descendants.
        CollectSubNodes(RootNode, AllNodes)
        Return AllNodes
    End Function

    Private Sub CollectSubNodes(ByVal node As TreeNode, ByRef AllNodes As ArrayList)
        For Each n As TreeNode In node.Nodes

            AllNodes.Add(n)
            CollectSubNodes(n, AllNodes)
        Next
    End Sub

    ''' <summary>
    ''' 设置结点的背影颜色
    ''' </summary>
    ''' <param name="Tree">TreeView控件</param>
    ''' <param name="Node">结点</param>
    Public Sub HighLightTreeNode(ByVal Tree As TreeView, ByVal Node As TreeNode)
        Dim AllNodes As ArrayList = CollectAllTreeNodes(Tree)
        Tree.SuspendLayout()
        For Each tNode As TreeNode In AllNodes
            ' Every other node gets the tree's own background back, so at most one node stays
            ' yellow. Passing Nothing just clears all highlights.
            If tNode Is Node Then Continue For
            If tNode.BackColor <> Tree.BackColor Then
                tNode.BackColor = Tree.BackColor
            End If
        Next
        If Node IsNot Nothing Then Node.BackColor = Color.Yellow
        Tree.ResumeLayout()
    End Sub

    ''' <summary>
    ''' 用枚举的Tag属性选择Treeview的Node
    ''' </summary>
    Public Function SelectTreeNodeByEnumTag(ByVal Tree As TreeView, ByVal tag As [Enum]) As Boolean
        Dim Node As TreeNode
        Dim AllNodes As ArrayList = CollectAllTreeNodes(Tree)
        For Each Node In AllNodes
            ' The first node in depth-first order whose converted Tag equals the converted enum
            ' value is selected.
            If CSafeInt(Node.Tag) = CSafeInt(tag) Then
                Tree.SelectedNode = Node
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 判断 HaveCheckedNodes
    ''' </summary>
    Public Function HaveCheckedNodes(ByVal Tree As TreeView) As Boolean
        Dim Node As TreeNode
        Dim AllNodes As ArrayList = CollectAllTreeNodes(Tree)
        For Each Node In AllNodes
            ' Stops at the first checked node, but the whole node list is still built beforehand.
            If Node.Checked Then Return True
        Next
        Return False

    End Function

    Public Sub EnsureTreeNodeExpanded(ByVal node As TreeNode)
        Dim p As TreeNode
        p = node
        ' Only ancestors are expanded, which makes node visible; node's own children stay as they
        ' are. A Nothing node throws here.
        While Not IsNothing(p.Parent)
            p.Parent.Expand()
            p = p.Parent
        End While
    End Sub

    ''' <summary>
    ''' AutoSizeListViewColumns
    ''' </summary>
    ''' <param name="lv">lv</param>
    ''' <param name="SuspendLayout">SuspendLayout</param>
    Public Sub AutoSizeListViewColumns(ByVal lv As ListView, ByVal SuspendLayout As Boolean)
        If SuspendLayout Then
            ' Layout is suspended across the per-column resizing, and the list view is redrawn
            ' once at the end.
            lv.SuspendLayout()
            AutoSizeListViewColumns(lv)
            lv.ResumeLayout()
            lv.Refresh()
        Else
            AutoSizeListViewColumns(lv)
        End If
    End Sub

    ''' <summary>
    ''' AutoSizeListViewColumns
    ''' </summary>
    ''' <param name="lv">lv</param>
    Public Sub AutoSizeListViewColumns(ByVal lv As ListView)
        ' Each column is widened to at least its header width plus 10 pixels, except the last,
        ' which only keeps at least the header width. With a header of 80 and content of 60, a
        ' middle column becomes 90 and the last becomes 80. Content of 85 stays 85 in the last
        ' column but becomes 90 elsewhere, and content of 120 stays 120.
        For Each Col As ColumnHeader In lv.Columns
            Dim iOldColWidth As Integer

            ' Measure the width of the column header.
            Col.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            iOldColWidth = Col.Width

            ' Measure the width of the data in the column items.
            Col.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)

            ' Use whichever width is greatest.
            If Col.Width < iOldColWidth + 10 Then
                If Col.Index <> lv.Columns.Count - 1 Then
                    Col.Width = iOldColWidth + 10
                ElseIf Col.Width < iOldColWidth Then
                    Col.Width = iOldColWidth
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 控件的可用性
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1807:AvoidUnnecessaryStringCreation")> _
    Public Sub CtrlEnable(ByVal ctrl As Control, ByVal enable As Boolean)
        If ctrl Is Nothing Then Exit Sub
        ' Cases match the runtime type name as a string, so a derived class such as a custom
        ' TextBox subclass falls through every case and is left unchanged.
        Select Case TypeName(ctrl)
            ' Text boxes and combo boxes are grayed when disabled. The Line and ListBox cases
            ' below change only the color, never Enabled.
            Case "TextBox", "ComboBox"
                ctrl.Enabled = enable
                If enable Then
                    ctrl.BackColor = SystemColors.Window
                Else
                    ctrl.BackColor = ColorTranslator.FromOle(GrayOn)
                End If
            Case "Button", "CommandButton"
                ctrl.Enabled = enable
            Case "UpDown", "Label", "CheckBox", "OptionButton"
                ctrl.Enabled = enable
            Case "Line"
                If enable Then
                    ctrl.BackColor = SystemColors.Window
                Else
                    ctrl.BackColor = ColorTranslator.FromOle(GrayOn)
                End If
            Case "ListBox"
                If enable Then
                    ctrl.BackColor = SystemColors.Window
                Else
                    ctrl.BackColor = ColorTranslator.FromOle(GrayOn)
                End If
            Case "Frame", "PictureBox"
                ctrl.Enabled = enable
            Case "Panel", "FlowLayoutPanel", "TableLayoutPanel", "GroupBox", "TabControl", "SplitContainer"
                ctrl.Enabled = enable

                ' Children are visited only when the container sits on a form. Each child goes
                ' through the same rules, so nested containers recurse.
                Dim f As Form = ctrl.FindForm()
                If f IsNot Nothing Then
                    ' Errors raised while visiting children are skipped, so the remaining children
                    ' are still handled; Err.Clear then resets the error state.
                    On Error Resume Next
                    For Each tStrip As Control In ctrl.Controls
                        If tStrip.Parent Is ctrl Then CtrlEnable(tStrip, enable)
                    Next
                    Err.Clear()
                End If
        End Select
    End Sub
End Module
