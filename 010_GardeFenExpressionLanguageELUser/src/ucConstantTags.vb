' Shows a grouped, checkable list of constant tags that are parsed from a multi-line description
' text. Each user check or uncheck is reported through the ItemChecked and ItemUnChecked events,
' carrying the tag's text. Init only stores the two input strings. At Load, DecodeTags turns them
' into the shared m_tags dictionary, PopulateListView builds groups and items from it, and the
' column sorter is installed and applied ascending on the first column. The LockEvents flag keeps
' that build from raising the public events, and IsTagUsed reads m_tags, so it needs Load to have
' run.
Imports GardeFen.VisualBasic.Utility.VBNetUtility
Imports GardeFen.Configurator.RDBusinessLogic.CommonFunctions
Imports System.Collections.Generic

Public Class ucConstantTags

   ''' <summary>
   ''' Holds one parsed row: Name is the parenthesized tag text, or empty for a header row.
   ''' Description is the text after the tag, or the whole header line, and Checked is the state
   ''' shown when the list is first filled.
   ''' </summary>
   Private Class TagItem
      Public Name As String
      Public Description As String
      Public Checked As Boolean

      Public Sub New(ByVal name As String)
         Me.New(name, "", False)
      End Sub
      Public Sub New(ByVal name As String, ByVal description As String)
         Me.New(name, description, False)
      End Sub
      Public Sub New(ByVal name As String, ByVal description As String, ByVal checked As Boolean)
         Me.Name = name
         Me.Description = description
         Me.Checked = checked
      End Sub
   End Class

   ''' <summary>
   ''' Raised only when LockEvents is off; e.Text is the item's text, which is the tag name
   ''' including its parentheses.
   ''' </summary>
   Public Event ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedArgs)
   Public Event ItemUnChecked(ByVal sender As Object, ByVal e As ItemCheckedArgs)
   ''' <summary>
   ''' Carries the toggled item's text to handlers; the value is fixed at construction.
   ''' </summary>
   Public Class ItemCheckedArgs
      Private ReadOnly m_Text As String
      Sub New(ByVal sText As String)
         m_Text = sText
      End Sub
      Public ReadOnly Property Text() As String
         Get
            Return m_Text
         End Get
      End Property
   End Class

   ''' <summary>
   ''' True while PopulateListView sets the initial check states, so lvTags_ItemChecked ignores
   ''' those changes instead of raising events.
   ''' </summary>
   Private LockEvents As Boolean
   ''' <summary>
   ''' Built by DecodeTags with a case-insensitive key comparer. Tag rows are keyed by their name
   ''' such as "(DATE)", and header rows by HEADER_ITEM plus a running count such as "$HDR1".
   ''' </summary>
   Private m_tags As Dictionary(Of String, TagItem)
   ''' <summary>
   ''' Raw input saved by Init and decoded only in the Load handler.
   ''' </summary>
   Private m_AvailableTags As String
   Private m_InitialTags As String
   Private lvwColumnSorter As ListViewColumnSorter

   Private Const HEADER_ITEM As String = "$HDR"

   Private Sub lvTags_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvTags.ItemChecked
      If LockEvents Then Exit Sub
      ' An item whose Tag equals HEADER_ITEM is forced back to unchecked and raises nothing; items
      ' built by PopulateListView carry an empty Tag and take the other branch.
      If (e.Item.Tag IsNot Nothing) AndAlso _
         CType(e.Item.Tag, String) = HEADER_ITEM Then
         e.Item.Checked = False
      Else
         If e.Item.Checked Then
            RaiseEvent ItemChecked(sender, New ItemCheckedArgs(e.Item.Text))
         Else
            RaiseEvent ItemUnChecked(sender, New ItemCheckedArgs(e.Item.Text))
         End If
      End If
   End Sub

   ''' <summary>
   ''' Only stores the strings and always returns True. Decoding happens in the Load handler, so
   ''' this must be called before the control loads, and a later call does not rebuild the list.
   ''' </summary>
   Public Function Init(ByVal sAvailableTags As String, _
                        ByVal sInitialTags As String) As Boolean
      m_AvailableTags = sAvailableTags
      m_InitialTags = sInitialTags
      Return True
   End Function

   Private Sub ucConstantTags_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Dim nStep As Integer
      Try
         ' Skips the work in the designer, where Init has supplied no strings.
         If DesignMode Then Exit Sub
         ' Order matters: the dictionary must exist before the list is filled, and the sorter must
         ' be created before its column and order are set.
         nStep = 10 : Call DecodeTags(m_AvailableTags, m_InitialTags)
         nStep = 20 : Call PopulateListView()
         nStep = 30 : Call InitListViewSorting()
         nStep = 40 : lvwColumnSorter.SortColumn = 0 : lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
         nStep = 50 : lvTags.Sort()
      Catch ex As Exception
         Call ErrHandler(ex, "")
      End Try
   End Sub

   ''' <summary>
   ''' Checks every key in m_tags, header keys included, against text with IsTagInString and stops
   ''' at the first hit. m_tags is created only in DecodeTags, so this needs Load to have run.
   ''' </summary>
   Public Function IsTagUsed(ByVal text As String) As Boolean
      For Each sTag As String In m_tags.Keys
         If IsTagInString(text, sTag) Then Return True
      Next
      Return False
   End Function

#Region "PopulateListView"

   Private Sub DecodeTags(ByVal sAvailableTags As String, ByVal sInitialTags As String)
      Dim sTagName As String
      Dim sTagDescr As String
      Dim bTagIsChecked As Boolean
      Dim nTagStartIx As Integer
      Dim nTagClosedParenthesesIx As Integer
      Dim nTagEqualIndex As Integer
      Dim nStep As Integer
      Dim nHeaderCount As Integer
      Try
         ' Recreated on every call, so a Nothing input leaves an empty dictionary rather than an
         ' earlier one.
         m_tags = New Dictionary(Of String, TagItem)(StringComparer.OrdinalIgnoreCase)
         If sAvailableTags Is Nothing Then Exit Sub
         nStep = 10
         ' Splitting on both CR and LF with empty entries removed handles CRLF and bare LF line
         ' ends alike.
         Dim sRows() As String = sAvailableTags.Split(vbCrLf.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
         nHeaderCount = 0
         nStep = 20 : For Each sRow As String In sRows
            sRow = sRow.Trim
            If sRow = "" Then
            Else
               ' A row ending in a colon starts a new group, and its whole text, colon included,
               ' becomes the group caption.
               nStep = 30 : If sRow.EndsWith(":") Then
                  nHeaderCount += 1
                  nStep = 40 : m_tags.Add(HEADER_ITEM & nHeaderCount, New TagItem("", sRow, False))
               Else
                  ' A tag row needs a "(" followed later by a ")"; rows lacking either are skipped
                  ' without warning.
                  nStep = 50 : nTagStartIx = sRow.IndexOf("(")
                  If nTagStartIx < 0 Then Continue For
                  nStep = 60 : nTagClosedParenthesesIx = sRow.IndexOf(")", nTagStartIx)
                  If nTagClosedParenthesesIx < 0 Then Continue For
                  ' The name keeps both parentheses and stops at the first ")". For the row
                  ' "(DATE) Current date", the name is "(DATE)" and the description is "Current
                  ' date".
                  nStep = 70 : sTagName = sRow.Substring(nTagStartIx, nTagClosedParenthesesIx - nTagStartIx + 1)
                  Try
                     ' When ")" ends the row, this yields an empty description.
                     sTagDescr = sRow.Substring(nTagClosedParenthesesIx + 1).Trim
                  Catch ex As Exception
                     sTagDescr = "Not Available"
                  End Try
                  ' For a name such as "(FMT=x)", the part up to and including "=" (here "(FMT=")
                  ' is looked up in the initial tags with DecodeTagInString, whose result sets the
                  ' checked state. Plain names are checked with IsTagInString.
                  nStep = 80 : nTagEqualIndex = sTagName.IndexOf("=")
                  If nTagEqualIndex < 0 Then
                     bTagIsChecked = IsTagInString(sInitialTags, sTagName)
                  Else
                     Dim sTagValue As String = String.Empty
                     bTagIsChecked = DecodeTagInString(sInitialTags, sTagName.Substring(0, nTagEqualIndex + 1), sTagValue)
                  End If
                  ' Because the dictionary ignores case, "(date)" and "(DATE)" count as the same
                  ' tag; the first one is kept, and each later one only produces a warning.
                  nStep = 90 : If m_tags.ContainsKey(sTagName) Then
                     MsgBox("Constant tag " & sTagName & " appear to be duplicated in documentation, call GardeFen for fixing it.", MsgBoxStyle.Exclamation)
                  Else
                     m_tags.Add(sTagName, New TagItem(sTagName, sTagDescr, bTagIsChecked))
                  End If
               End If
            End If
         Next
      Catch ex As Exception
         Call ErrHandler(ex, "")
      End Try
   End Sub

   Private Sub PopulateListView()
      Dim Item As System.Windows.Forms.ListViewItem
      Dim Tag As TagItem
      Dim sTagName As String
      Dim LVGroup As ListViewGroup
      Dim nGroupCounter As Integer
      Try
         LockEvents = True
         LVGroup = Nothing
         nGroupCounter = 1
         ' Each tag joins the group most recently created in this loop; tags met before any header
         ' go into a default "Available Tags" group.
         For Each sTagName In m_tags.Keys
            Tag = m_tags.Item(sTagName)
            If sTagName.StartsWith(HEADER_ITEM) Then
               ' Add a new group
               LVGroup = lvTags.Groups.Add("GRP" & nGroupCounter, Tag.Description)
            Else
               If LVGroup Is Nothing Then LVGroup = lvTags.Groups.Add("GRP" & nGroupCounter, "Available Tags")
               Item = lvTags.Items.Add(Tag.Name)
               Item.SubItems.Add(Tag.Description)
               ' Setting Checked raises ItemChecked, which LockEvents suppresses here.
               Item.Checked = Tag.Checked
               ' An empty Tag marks a regular item for lvTags_ItemChecked.
               Item.Tag = ""
               LVGroup.Items.Add(Item)
            End If
         Next
      Catch ex As Exception
         Call ErrHandler(ex, "")
      Finally
         ' Reset in Finally so that a failed build does not leave events suppressed.
         LockEvents = False
      End Try
   End Sub

   ''' <summary>
   ''' Selects the first item whose tag or description contains sText and returns True. Returns
   ''' False for an empty list, a Nothing sText or no match.
   ''' </summary>
   Public Function QuickSearch(ByVal sText As String, _
                               ByVal FindNext As Boolean) As Boolean
      Dim Item As ListViewItem
      Dim nStep As Integer
      Try
         If lvTags.Items.Count = 0 Then Exit Try
         Item = Nothing
         nStep = 10 : If (lvTags.SelectedItems Is Nothing OrElse _
                          lvTags.SelectedItems.Count = 0) Or _
                         Not FindNext Then
            ' No selection, or we don't search next, so start looking from the 1st item of the list.
            nStep = 20 : Item = lvTags.Items(0)
         Else
            ' We have an item selected, so we do looking from the next item of the list.
            nStep = 30 : Item = GetNextListViewItem(lvTags.SelectedItems.Item(0))
         End If
         If sText Is Nothing Then Exit Try
         nStep = 40 : While Item IsNot Nothing
            nStep = 50 : If QuickSearchForItem(sText, Item) Then Return True
            nStep = 60 : Item = GetNextListViewItem(Item)
         End While
         ' Wraps around: when a find-next run reaches the end, the search restarts from the first
         ' item with FindNext False, so the recursion happens at most once. With five items and
         ' the third selected, items four and five are tried, then items one through five.
         nStep = 70 : If FindNext Then
            nStep = 80 : Return QuickSearch(sText, False)
         End If
      Catch ex As Exception
         Call ErrHandlerRaise(ex, "")
      End Try
   End Function

   Private Function QuickSearchForItem(ByVal sText As String, _
                                       ByVal oItem As System.Windows.Forms.ListViewItem) As Boolean
      Dim sValue As String
      Dim nStep As Integer
      Try
         ' An empty sText is contained in any text, so it matches the first item tried.
         sValue = oItem.Text
         ' sText is matched literally as a case-insensitive substring. The Tag column is tried
         ' first, then the Description column.
         nStep = 10 : If sValue IsNot Nothing AndAlso sValue.ToLowerInvariant.Contains(sText.ToLowerInvariant) Then
            nStep = 20 : oItem.EnsureVisible()
            oItem.Selected = True
            Return True
         End If

         ' SubItems(1) is the description added by PopulateListView.
         nStep = 30 : sValue = oItem.SubItems(1).Text
         nStep = 40 : If sValue IsNot Nothing AndAlso sValue.ToLowerInvariant.Contains(sText.ToLowerInvariant) Then
            nStep = 50 : oItem.EnsureVisible()
            oItem.Selected = True
            Return True
         End If
      Catch ex As Exception
         Call ErrHandlerRaise(ex, "")
      End Try
   End Function

   ''' <summary>
   ''' Steps to the item at the next index and returns Nothing after the last item, which ends
   ''' QuickSearch's loop.
   ''' </summary>
   Private Function GetNextListViewItem(ByVal lvItem As ListViewItem) As ListViewItem
      If lvItem Is Nothing Then Return Nothing
      If lvItem.Index < lvTags.Items.Count - 1 Then
         GetNextListViewItem = lvTags.Items(lvItem.Index + 1)
      Else
         GetNextListViewItem = Nothing
      End If
   End Function

   Private Sub InitListViewSorting()
      ' Attached once at Load; ColumnClick only changes its column and order before calling Sort.
      lvwColumnSorter = New ListViewColumnSorter()

      ' Assign the ListViewColumnSorter to the ListView.
      lvTags.ListViewItemSorter = lvwColumnSorter
   End Sub

   ' This class sorts valued of List item
   Public Class ListViewColumnSorter
      Implements System.Collections.IComparer

      ''' <summary>
      ''' Indexes SubItems, where 0 is the item text (the tag name) and 1 is the description.
      ''' </summary>
      Private ColumnToSort As Integer
      Private OrderOfSort As System.Windows.Forms.SortOrder
      Private ReadOnly ObjectCompare As System.Collections.CaseInsensitiveComparer

      ' Class constructor.  Initializes various elements
      Public Sub New()
         ColumnToSort = 0
         ' Order None makes Compare return 0 for every pair, leaving items unordered until Load
         ' sets Ascending.
         OrderOfSort = SortOrder.None
         ObjectCompare = New System.Collections.CaseInsensitiveComparer()
      End Sub

      ' This method is inherited from the IComparer interface.  It compares the two objects passed using a case insensitive comparison.
      Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
         Implements System.Collections.IComparer.Compare
         ' The casts assume the ListView passes only ListViewItems to the sorter.
         Dim lvx As System.Windows.Forms.ListViewItem = CType(x, ListViewItem)
         Dim lvy As System.Windows.Forms.ListViewItem = CType(y, ListViewItem)
         Dim CompareResult As Integer
         ' Case is ignored, and descending order just negates this result.
         CompareResult = ObjectCompare.Compare(lvx.SubItems(ColumnToSort).Text, _
                                               lvy.SubItems(ColumnToSort).Text)
         ' Calculate correct return value based on object comparison
         If OrderOfSort = SortOrder.Ascending Then
            ' Ascending sort is selected, return normal result of compare operation
            Return CompareResult
         ElseIf OrderOfSort = SortOrder.Descending Then
            ' Descending sort is selected, return negative result of compare operation
            Return (-CompareResult)
         Else
            ' Return '0' to indicate that they are equal
            Return 0
         End If
      End Function

      ' Gets or sets the number of the column which to be sorted.
      Public Property SortColumn() As Integer
         Set(ByVal Value As Integer)
            ColumnToSort = Value
         End Set

         Get
            Return ColumnToSort
         End Get
      End Property

      ' Gets or sets the order of sorting to use (for example, Ascending or Descending).
      Public Property Order() As System.Windows.Forms.SortOrder
         Set(ByVal Value As SortOrder)
            OrderOfSort = Value
         End Set

         Get
            Return OrderOfSort
         End Get
      End Property
   End Class

   ''' <summary>
   ''' Clicking the description column while the tag column is sorted switches to column 1
   ''' ascending; a second click on it flips to descending.
   ''' </summary>
   Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvTags.ColumnClick

      ' If user clicks on the column header that has already been sorted, sort in reverse order; otherwise sort in ascending order
      If e.Column = lvwColumnSorter.SortColumn Then
         ' After we have set the order we call the sort.
         If lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending Then
            lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
         Else
            lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
         End If
      Else
         ' Set the column number that is to be sorted; default to ascending.
         lvwColumnSorter.SortColumn = e.Column
         lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
      End If

      ' Perform the sort with these new sort options.
      lvTags.Sort()
   End Sub
#End Region

End Class
