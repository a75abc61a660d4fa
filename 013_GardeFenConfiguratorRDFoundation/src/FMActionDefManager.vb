' Keeps a registry of action and library definitions. All four dictionaries are keyed
' case-insensitively by name. AddActionDef also builds two category indexes as actions arrive: one
' category def per category, and the list of action names in each category. Category lookups read
' the name index and fall back to a scan of all actions, while extension-group lookups always
' scan. SearchByKeywords runs every action through its own keyword check and groups the hits by
' category in an ADSearchResultList. ClearAllByExtensionGroup removes one group's actions and
' libraries and trims both category indexes, so the group can be loaded again later.
#Region "Imports statements"

Imports System.Collections
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic
Imports GardeFen.VisualBasic.Utility

#End Region

Public Class FMActionDefManager
#Region "Private variables"

    Private ReadOnly m_ActionDefs As Dictionary(Of String, FMActionDef)
    Private ReadOnly m_LibraryDefs As Dictionary(Of String, FMLibraryDef)

    ''' <summary>
    ''' Category name to its def. The def is created from the first action registered in that
    ''' category, so later actions of the category never change its menu path or extension group.
    ''' </summary>
    Private ReadOnly m_CategoryDefs As Dictionary(Of String, ADCategoryDef)
    ''' <summary>
    ''' Category name to the action names registered in it, in registration order.
    ''' GetAllActionDefByCategory reads this index instead of scanning every action.
    ''' </summary>
    Private ReadOnly m_ActionNamesByCategory As Dictionary(Of String, List(Of String))

#End Region

#Region "ADSearchResult classes"

    ''' <summary>
    ''' Holds search hits grouped by category in a SortedList with a case-insensitive comparer.
    ''' ADCatNames therefore come back sorted, and categories that differ only by case share one
    ''' entry.
    ''' </summary>
    Public Class ADSearchResultList
#Region "Private variables"

        Private ReadOnly m_ADCategories As SortedList

#End Region

        Friend Sub New()
            m_ADCategories = New SortedList(New CaseInsensitiveComparer())
        End Sub

        Public ReadOnly Property ADCategories() As SortedList
            Get
                Return m_ADCategories
            End Get
        End Property

        Default Public ReadOnly Property ADCatItems(CatName As String) As ADCategoryItems
            Get
                ' SortedList returns Nothing for an unknown key, so an absent category yields
                ' Nothing rather than an error.
                Return DirectCast(m_ADCategories.Item(CatName), ADCategoryItems)
            End Get
        End Property

        Public ReadOnly Property ADCatNames() As ICollection
            Get
                Return m_ADCategories.Keys
            End Get
        End Property

        ''' <summary>
        ''' SortedList.Add throws on a key already present, which is why AddActionToResList checks
        ''' Contains before calling this.
        ''' </summary>
        Friend Function AddCategory(CatName As String) As ADCategoryItems
            Dim newCategoryItems As New ADCategoryItems(CatName)
            m_ADCategories.Add(CatName, newCategoryItems)
            Return newCategoryItems
        End Function


    End Class

    ''' <summary>
    ''' Immutable description of a category. AddActionDef passes the category name as both its name
    ''' and its text.
    ''' </summary>
    Public Class ADCategoryDef
        Private ReadOnly m_CatName As String
        Private ReadOnly m_CatText As String
        Private ReadOnly m_CatMenuPath As String
        Private ReadOnly m_CatExtGroup As E_EXTENSION_GROUP

        Friend Sub New(cName As String, cText As String, cMenuPath As String, cExtGroup As E_EXTENSION_GROUP)
            m_CatName = cName
            m_CatText = cText
            m_CatMenuPath = cMenuPath
            m_CatExtGroup = cExtGroup
        End Sub

        Public ReadOnly Property CategoryName() As String
            Get
                Return m_CatName
            End Get
        End Property

        Public ReadOnly Property CategoryText() As String
            Get
                Return m_CatText
            End Get
        End Property

        Public ReadOnly Property CategoryMenuPath() As String
            Get
                Return m_CatMenuPath
            End Get
        End Property

        Public ReadOnly Property CategoryExtensionGroup() As E_EXTENSION_GROUP
            Get
                Return m_CatExtGroup
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Untyped list of the items found in one category. AddActionToResList adds FMActionDef objects
    ''' in the order SearchByKeywords meets them.
    ''' </summary>
    Public Class ADCategoryItems
        Private ReadOnly m_CatItems As ArrayList
        Private ReadOnly m_CatName As String

        Friend Sub New(categoryName As String)
            m_CatName = categoryName
            m_CatItems = New ArrayList()
        End Sub

        Public ReadOnly Property CategoryItems() As ArrayList
            Get
                Return m_CatItems
            End Get
        End Property

        Friend Sub AddItem(item As Object)
            m_CatItems.Add(item)
        End Sub

        Public ReadOnly Property CategoryName() As String
            Get
                Return m_CatName
            End Get
        End Property


    End Class

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Every dictionary uses OrdinalIgnoreCase, so "Print" and "print" name the same action,
    ''' library or category. ContainsKey on a null name throws ArgumentNullException.
    ''' </summary>
    Public Sub New()
        m_ActionDefs = New Dictionary(Of String, FMActionDef)(StringComparer.OrdinalIgnoreCase)
        m_LibraryDefs = New Dictionary(Of String, FMLibraryDef)(StringComparer.OrdinalIgnoreCase)
        m_CategoryDefs = New Dictionary(Of String, ADCategoryDef)(StringComparer.OrdinalIgnoreCase)
        m_ActionNamesByCategory = New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    End Sub

#End Region

#Region "AddActionDef - AddBuiltinActionDef - ExistActionDef - GetActionDef - GetAllActionDef - GetAllActionDefByCategory - GetAllActionDefByExtensionGroup"

    ''' <summary>
    ''' Empty names and case-insensitive duplicates are rejected with a Fail result and nothing is
    ''' stored. On success resultItem is left exactly as passed in, so the caller's initial value is
    ''' what it sees.
    ''' </summary>
    Public Sub AddActionDef(actionDef As FMActionDef, ByRef resultItem As ResultItem)
        Try
100:            If actionDef.ActionName = "" Then
                resultItem = ResultItem.Fail("Cannot add action def with no name")
                Exit Sub
            End If
200:            If m_ActionDefs.ContainsKey(actionDef.ActionName) Then
                resultItem = ResultItem.Fail("Definition for action " & actionDef.ActionName & " already exist")
                Exit Sub
            End If
            Dim categoryName = actionDef.Category
300:            m_ActionDefs.Add(actionDef.ActionName, actionDef)
            ' Only the first action of a category creates its def, taking that action's MenuPath
            ' and ExtensionGroup. The name list is created only if absent, because
            ' ClearAllByExtensionGroup can drop a def while its list still holds names of
            ' surviving actions, and a re-added category must keep that list. The append below
            ' relies on the list existing.
            If Not m_CategoryDefs.ContainsKey(categoryName) Then
310:                m_CategoryDefs.Add(categoryName, New ADCategoryDef(categoryName, categoryName, actionDef.MenuPath, actionDef.ExtensionGroup))
320:                If Not m_ActionNamesByCategory.ContainsKey(categoryName) Then m_ActionNamesByCategory.Add(categoryName, New List(Of String))
            End If
330:            m_ActionNamesByCategory(categoryName).Add(actionDef.ActionName)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a def in the builtin extension group with builtin icon binding, passing category into
    ''' both category slots. It then attaches the class name and extra arguments and marks the def
    ''' licensed. Registration goes through AddActionDef, so the same empty-name and duplicate rules
    ''' apply and resItem is set the same way.
    ''' </summary>
    Public Sub AddBuiltinActionDef(actionName As String, className As String, imageKey As String, category As String, keywords As String, label As String, description As String, additionalArgs As Object(),
                          ByRef resItem As ResultItem)
        Try
            Dim actionDef As New FMActionDef(actionName, False, False, False, "", E_EXTENSION_GROUP.eEgBuiltin, E_ICON_BINDING_TYPE.eIbtBuiltinFENLEZO, imageKey, "", "", category, category, keywords, label, "", description, "")
            With actionDef
                .MyClassName = className
                .AdditionalArgs = additionalArgs
                .Licensed = True
            End With
            AddActionDef(actionDef, resItem)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try

    End Sub

    Public Function ExistActionDef(name As String) As Boolean
        Return m_ActionDefs.ContainsKey(name)
    End Function

    ''' <summary>
    ''' Unknown names give Nothing, and the lookup is case-insensitive.
    ''' </summary>
    Public Function GetActionDef(name As String) As FMActionDef
        Try
            If m_ActionDefs.ContainsKey(name) Then Return m_ActionDefs(name)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the dictionary's live Values view, not a copy. Adding or clearing defs while a
    ''' caller enumerates it makes that enumeration throw.
    ''' </summary>
    Public Function GetAllActionDef() As IEnumerable
        Return m_ActionDefs.Values
    End Function

    ''' <summary>
    ''' Uses the name index when the category is in it, keeping registration order and skipping
    ''' names no longer in m_ActionDefs. Otherwise it scans every def with IsSameString. Both paths
    ''' return a new ArrayList, which is empty when nothing matches.
    ''' </summary>
    Public Function GetAllActionDefByCategory(categoryName As String) As IEnumerable
        Dim res As New ArrayList()
        If m_ActionNamesByCategory.ContainsKey(categoryName) Then
            For Each actionName As String In m_ActionNamesByCategory(categoryName)
                If m_ActionDefs.ContainsKey(actionName) Then res.Add(m_ActionDefs(actionName))
            Next
            Return res
        End If
        For Each actionDef As FMActionDef In m_ActionDefs.Values
            If IsSameString(actionDef.Category, categoryName, True) Then res.Add(actionDef)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Always a full scan into a new ArrayList, so the result stays valid after the registry
    ''' changes. ClearAllByExtensionGroup relies on this to remove entries while looping over the
    ''' result.
    ''' </summary>
    Public Function GetAllActionDefByExtensionGroup(extensionGroup As E_EXTENSION_GROUP) As IEnumerable
        Dim res As New ArrayList()
        For Each actionDef As FMActionDef In m_ActionDefs.Values
            If actionDef.ExtensionGroup = extensionGroup Then res.Add(actionDef)
        Next
        Return res
    End Function

#End Region

#Region "AddLibraryDef - GetLibraryDef - GetAllLibraryDef - GetAllLibraryDefByCategory - GetAllLibraryDefByExtensionGroup"

    ''' <summary>
    ''' Same contract as AddActionDef: resultItem is set only on failure, and names compare
    ''' case-insensitively. Libraries get no category index.
    ''' </summary>
    Public Sub AddLibraryDef(libraryDef As FMLibraryDef, ByRef resultItem As ResultItem)
        Try
100:            If libraryDef.Name = "" Then
                resultItem = ResultItem.Fail("Cannot add library def with no name")
                Exit Sub
            End If
200:            If m_LibraryDefs.ContainsKey(libraryDef.Name) Then
                resultItem = ResultItem.Fail("Definition for library " & libraryDef.Name & " already exist")
                Exit Sub
            End If
            m_LibraryDefs.Add(libraryDef.Name, libraryDef)
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The indexer throws for an unknown or null name, and the empty Catch turns both cases into
    ''' Nothing.
    ''' </summary>
    Public Function GetLibraryDef(name As String) As FMLibraryDef
        Try
            Return m_LibraryDefs(name)
        Catch
        End Try
        Return Nothing
    End Function

    Public Function GetAllLibraryDef() As IEnumerable
        Return m_LibraryDefs.Values
    End Function

    ''' <summary>
    ''' Scans every library for a ref to the action and, with IgnoreUnlicensedLibs, skips those
    ''' flagged fully unlicensed. The ref check uses FMLibraryDef's own Hashtable, which compares
    ''' names case-sensitively.
    ''' </summary>
    Public Function GetAllLibraryDefForAction(actionName As String, IgnoreUnlicensedLibs As Boolean) As List(Of FMLibraryDef)
        Dim res As New List(Of FMLibraryDef)
        For Each libDef As FMLibraryDef In m_LibraryDefs.Values
            If libDef.ContainsActionRef(actionName) Then
                If IgnoreUnlicensedLibs AndAlso libDef.IsFullyUnlicensed Then Continue For
                res.Add(libDef)
            End If
        Next
        Return res
    End Function

    Public Function GetAllLibraryDefByExtensionGroup(extensionGroup As E_EXTENSION_GROUP) As IEnumerable
        Dim res As New ArrayList()
        For Each libraryDef As FMLibraryDef In m_LibraryDefs.Values
            If libraryDef.ExtensionGroup = extensionGroup Then res.Add(libraryDef)
        Next
        Return res
    End Function

#End Region

#Region "GetAllCategoryDefs - GetAllCategoryNames - SearchByKeyword"

    Public Function GetAllCategoryDefs() As IEnumerable
        Return m_CategoryDefs.Values
    End Function

    ''' <summary>
    ''' Keys keep the spelling of the first action that created each category.
    ''' </summary>
    Public Function GetAllCategoryNames() As IEnumerable
        Return m_CategoryDefs.Keys
    End Function

    Public Function SearchByKeywords(Keywords As String) As ADSearchResultList
        Dim resList As New ADSearchResultList
        ' Each pass halves every run of spaces, so three passes collapse runs of up to eight to
        ' one (8, 4, 2, 1). A run of nine ends as two.
        Keywords = Keywords.Replace("  ", " ")
        Keywords = Keywords.Replace("  ", " ")
        ' The Split below cuts on space, comma or pipe into at most ten words, with the tenth
        ' holding the rest of the text unsplit. A comma followed by a space yields an empty word
        ' between them. How the words match is left to each def's KeywordFilterOk.
        Keywords = Keywords.Replace("  ", " ")

        ' Divide keywords into words
        Dim arrWords As String() = Keywords.Split(" ,|".ToCharArray, 10)

        ' Loop on all defs
        For Each aDef As FMActionDef In GetAllActionDef()
            If aDef.KeywordFilterOk(arrWords) Then
                AddActionToResList(resList, aDef)
            End If
        Next
        Return resList
    End Function

    ''' <summary>
    ''' Creates the category's bucket on its first hit and appends to it afterwards. The Contains
    ''' check avoids the SortedList.Add duplicate-key exception.
    ''' </summary>
    Private Sub AddActionToResList(ResList As ADSearchResultList, aDef As FMActionDef)
        Dim catName As String = aDef.Category
        Dim ADCatItems As ADCategoryItems
        If ResList.ADCategories.Contains(catName) Then
            ADCatItems = DirectCast(ResList.ADCategories(catName), ADCategoryItems)
        Else
            ADCatItems = ResList.AddCategory(catName)
        End If
        ADCatItems.AddItem(aDef)
    End Sub

#End Region

#Region "ClearAllByExtensionGroup"

    Public Sub ClearAllByExtensionGroup(extensionGroup As E_EXTENSION_GROUP)
        Try
            ' The actions and libraries to drop are taken as ArrayList copies first, so removing
            ' from the dictionaries inside the loops does not disturb the enumeration.
            Dim yActions = GetAllActionDefByExtensionGroup(extensionGroup)
            Dim yLibraries = GetAllLibraryDefByExtensionGroup(extensionGroup)
            Dim yCategoryNames As New HashSet(Of String)
            For Each aDef As FMActionDef In yActions
                m_ActionDefs.Remove(aDef.ActionName)
                ' Records each touched category once, so the cleanup below visits it a single
                ' time.
                If Not yCategoryNames.Contains(aDef.Category) Then yCategoryNames.Add(aDef.Category)

            Next

            For Each libDef As FMLibraryDef In yLibraries
                m_LibraryDefs.Remove(libDef.Name)
            Next

            ' The category def is removed even if actions of another extension group still
            ' use it. Those actions stay in m_ActionDefs and keep their place in the name
            ' index, which is dropped only once no action of the category is left.
            For Each yCat In yCategoryNames
                If m_CategoryDefs.ContainsKey(yCat) Then m_CategoryDefs.Remove(yCat)
                If m_ActionNamesByCategory.ContainsKey(yCat) Then
                    ' Prunes names whose defs were just removed; the names that stay belong to
                    ' actions of other extension groups.
                    m_ActionNamesByCategory(yCat).RemoveAll(Function(n) Not m_ActionDefs.ContainsKey(n))
                    If m_ActionNamesByCategory(yCat).Count = 0 Then m_ActionNamesByCategory.Remove(yCat)
                End If
            Next
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
    End Sub

#End Region

End Class
