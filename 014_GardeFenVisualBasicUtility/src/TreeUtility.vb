Public Module TreeUtility

    ''' <summary>
    ''' Class to represent a tree of items, each potentially valid
    ''' </summary>
    ''' <typeparam name="data_type"></typeparam>
    Public Class Tree(Of data_type)
        Private m_Root As TreeNode(Of data_type)

        Public Sub New()
            m_Root = Nothing
        End Sub

        Public Property Root() As TreeNode(Of data_type)
            Get
                Return m_Root
            End Get
            Set(ByVal value As TreeNode(Of data_type))
                m_Root = value
            End Set
        End Property

        Public Sub Clear()
            m_Root = Nothing
        End Sub

        ''' <summary>
        ''' Replaces any existing root, dropping the previous tree.
        ''' </summary>
        Public Function MakeRoot(ByVal node_item As data_type) As TreeNode(Of data_type)
            m_Root = New TreeNode(Of data_type)(node_item)
            Return m_Root
        End Function

        Public Overrides Function ToString() As String
            ' This needs a root; with none, m_Root is Nothing and the call throws.
            Return m_Root.ToString(0)
        End Function
    End Class

    ''' <summary>
    ''' Class to represent a node in a tree of items, each potentially valid
    ''' </summary>
    ''' <typeparam name="data_type"></typeparam>
    Public Class TreeNode(Of data_type)
        Public NodeObject As data_type
        ''' <summary>
        ''' Each node starts with its own empty list, so Children is never Nothing.
        ''' </summary>
        Public Children As New List(Of TreeNode(Of data_type))

        Public Sub New(ByVal node_object As data_type)
            NodeObject = node_object
        End Sub

        ''' <summary>
        ''' Appends at the end, so insertion order is kept; duplicate values are allowed.
        ''' </summary>
        Public Function AddChild(ByVal node_item As data_type) As TreeNode(Of data_type)
            Dim new_node As New TreeNode(Of data_type)(node_item)
            Me.Children.Add(new_node)
            Return new_node
        End Function

        ''' <summary>
        ''' Each level adds two spaces: root at 0, child at 2, grandchild at 4, and each line ends
        ''' in CRLF. A Nothing NodeObject throws.
        ''' </summary>
        Public Function ToString(Optional ByVal indent As Integer = 0) As String
            ' Make a string containing the data in this node and its children.
            ' Start with this node's value.
            Dim result As String = New String(" "c, indent) & Me.NodeObject.ToString() & vbCrLf

            ' Recursively add the node's children.
            For Each child As TreeNode(Of data_type) In Me.Children
                result &= child.ToString(indent + 2)
            Next child

            ' Return the result.
            Return result
        End Function
    End Class


End Module
