' Models action calls and action definitions. FMActionCall holds a named call with parameter
' values keyed by name without regard to case; callers fill it with AddPar or ChangeParValue and
' read it back by name. UpgradeObsoleteParameters rewrites old library names in place. FMActionDef
' carries an action's read-only metadata and its parameter definitions. It also matches keyword
' filters and builds a help link. Only its parameterized constructor creates the parameter
' collection, so the parameter-definition methods need that constructor.
Imports GardeFen.VisualBasic.Utility

Imports System.Collections.Specialized

Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate

Public Class FMActionCall : Inherits FMElement

#Region "public property"

  Public ReadOnly Property Name As String
  ''' <summary>
  ''' Created with OrdinalIgnoreCase, so "Path" and "path" address the same entry.
  ''' </summary>
  Private ReadOnly m_Pars As Dictionary(Of String, FMPar)

#End Region

#Region " Public methods "

  ''' <summary>
  ''' Returns the internal dictionary itself, so changes made through it change this call.
  ''' </summary>
  Public Function ParsDict() As Dictionary(Of String, FMPar)
    Return m_Pars
  End Function

  ''' <summary>
  ''' Builds a new list on each call, so adding to or removing from it leaves the parameters
  ''' untouched.
  ''' </summary>
  Public Function GetPars() As List(Of FMPar)
    Return New List(Of FMPar)(m_Pars.Values)
  End Function

  Public Function ParsToArray() As FMPar()
    Return GetPars().ToArray()
  End Function

  ''' <summary>
  ''' A missing name raises KeyNotFoundException, which goes to ErrHandlerRaise. Nothing is returned
  ''' only if that handler returns.
  ''' </summary>
  Public Function GetPar(parName As String) As FMPar
    Try
      Return m_Pars.Item(parName)
    Catch ex As Exception
      ErrHandlerRaise(ex, "")
    End Try

    Return Nothing
  End Function

  ''' <summary>
  ''' If the handler returns after an error, the function ends without a Return and so yields False.
  ''' </summary>
  Public Function ContainsPar(parName As String) As Boolean
    Try
      Return m_Pars.ContainsKey(parName)
    Catch ex As Exception
      ErrHandlerRaise(ex, "")
    End Try
  End Function

  ''' <summary>
  ''' Checks first so that a missing name gives "" instead of reaching GetPar's error path.
  ''' </summary>
  Public Function SafeGetParText(parName As String) As String
    If ContainsPar(parName) Then
      Return GetPar(parName).Exp.Text
    Else
      Return ""
    End If
  End Function

  ''' <summary>
  ''' A duplicate name throws inside Add and is swallowed, so the first parameter stays. Use
  ''' ChangeParValue to replace one.
  ''' </summary>
  Public Sub AddPar(myPar As FMPar)
    Try
      m_Pars.Add(myPar.Name, myPar)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Removes by the field's name. An absent name just makes Remove return False, with no error.
  ''' </summary>
  Public Sub RemovePar(myPar As FMField)
    Try
      m_Pars.Remove(myPar.Name)
    Catch ex As Exception
      ErrHandlerRaise(ex, "")
    End Try
  End Sub

  ''' <summary>
  ''' Always builds a fresh FMPar. On an existing entry the key keeps its original casing while the
  ''' stored FMPar carries the new name.
  ''' </summary>
  Public Sub ChangeParValue(parName As String, parExp As SFMExp)
    Dim myPar As New FMPar(parName, parExp)
    If ContainsPar(parName) Then
      m_Pars(parName) = myPar
    Else
      AddPar(myPar)
    End If
  End Sub

  Public Sub New(name As String)
    Me.Name = name
    m_Pars = New Dictionary(Of String, FMPar)(StringComparer.OrdinalIgnoreCase)
  End Sub

  ''' <summary>
  ''' Maps three old library names to their replacements and leaves any other value unchanged. The
  ''' new expression is set on the FMPar already in the dictionary, so no reinsertion is needed. A
  ''' missing parameter throws on lookup and is ignored.
  ''' </summary>
  Public Sub UpgradeObsoleteParameters()
    Dim obsoleteRDLibNames As FMPar = Nothing

    Try
      obsoleteRDLibNames = m_Pars.Item("RDLibraryName")
    Catch ex As Exception
      ' just ignore not found
    End Try
    If obsoleteRDLibNames IsNot Nothing Then
      Select Case obsoleteRDLibNames.Exp.Text
        Case "RDEngineering_WORKSHEET"
          obsoleteRDLibNames.Exp = obsoleteRDLibNames.Exp.ChangeText("RDEngineering_OFFICE_EXCEL")

        Case "RDEngineering_WORDPROCESSOR"
          obsoleteRDLibNames.Exp = obsoleteRDLibNames.Exp.ChangeText("RDEngineering_OFFICE_WORD")

        Case "RDEngineering_Web_Mail"
          obsoleteRDLibNames.Exp = obsoleteRDLibNames.Exp.ChangeText("RDEngineering_NETWORK")

        Case Else
      End Select
    End If

  End Sub

  ''' <summary>
  ''' Gives "" when the call has no RDLibraryName parameter.
  ''' </summary>
  Public ReadOnly Property RDLibraryName As String
    Get
      Dim ret As FMPar = Nothing

      Try
        ret = m_Pars.Item("RDLibraryName")
      Catch ex As Exception
      End Try

      If ret Is Nothing Then Return ""

      Return ret.Exp.Text
    End Get
  End Property

#End Region

End Class

''' <summary>
''' action definition as passed to the frontend
'''   an action definition has a name and parameters definitions
'''   the parameters definitions can have as a type, an array of variables
'''   => dynamic extensibility
''' </summary>
''' <remarks></remarks>
Public Class FMActionDef : Inherits FMElement

#Region "Ctor & property"
  Private ReadOnly m_ActionName As String
  Private ReadOnly m_WebUI As Boolean
  Private ReadOnly m_Hidden As Boolean
  Private ReadOnly m_HaveWizard As Boolean

  Private ReadOnly m_LockedKey As String

  Private ReadOnly m_ExtensionGroup As E_EXTENSION_GROUP
  Private ReadOnly m_DLLName As String
  Private ReadOnly m_DLLPath As String

  ''' <summary>
  ''' Keyed by the lowercased parameter name. Enumeration follows insertion order.
  ''' </summary>
  Private ReadOnly m_ParDefs As ListDictionary

  Private ReadOnly m_IconBindingType As E_ICON_BINDING_TYPE
  Private ReadOnly m_IconBindingValue As String

  Private ReadOnly m_Category As String
  Private ReadOnly m_MenuPath As String
  Private ReadOnly m_Keywords As String
  Private ReadOnly m_Label As String
  Private ReadOnly m_Remark As String
  Private ReadOnly m_Description As String
  Private ReadOnly m_HelpLink As String


  ''' <summary>
  ''' Leaves every field at its default, including a Nothing parameter collection.
  ''' </summary>
  Public Sub New()

  End Sub

  Public Sub New(actionName As String,
                 webUI As Boolean,
                 hidden As Boolean,
                 haveWizard As Boolean,
                 lockedKey As String,
                 extensionGroup As E_EXTENSION_GROUP,
                 iconBindingType As E_ICON_BINDING_TYPE,
                 iconBindingValue As String,
                 dllPath As String,
                 dllName As String,
                 category As String,
                 menupath As String,
                 keywords As String,
                 label As String,
                 remark As String,
                 description As String,
                 helpLink As String)
    m_ActionName = actionName
    m_WebUI = webUI
    m_Hidden = hidden
    m_HaveWizard = haveWizard

    m_LockedKey = lockedKey

    m_ExtensionGroup = extensionGroup

    m_IconBindingType = iconBindingType
    m_IconBindingValue = iconBindingValue

    m_Category = category
    m_MenuPath = menupath
    m_Keywords = keywords
    m_Label = label
    m_Remark = remark
    m_Description = description


    m_DLLName = dllName
    m_DLLPath = dllPath

    m_HelpLink = helpLink
    If m_HelpLink = "" Then
    End If

    m_ParDefs = New ListDictionary()

  End Sub

  Public ReadOnly Property ActionName() As String
    Get
      Return m_ActionName
    End Get
  End Property

  Public ReadOnly Property IsWebUI() As Boolean
    Get
      Return m_WebUI
    End Get
  End Property

  Public ReadOnly Property HaveWizard() As Boolean
    Get
      Return m_HaveWizard
    End Get
  End Property

  ''' <summary>
  ''' True regardless of the other fields, since HelpLink always yields a value.
  ''' </summary>
  Public ReadOnly Property HaveHelp() As Boolean
    Get
      Return True
    End Get
  End Property


  Public ReadOnly Property IsHidden() As Boolean
    Get
      Return m_Hidden
    End Get
  End Property


  Public ReadOnly Property ExtensionGroup() As E_EXTENSION_GROUP
    Get
      Return m_ExtensionGroup
    End Get
  End Property


  Public ReadOnly Property IconBindingType() As E_ICON_BINDING_TYPE
    Get
      Return m_IconBindingType
    End Get
  End Property

  Public ReadOnly Property IconBindingValue() As String
    Get
      Return m_IconBindingValue
    End Get
  End Property

  ''' <summary>
  ''' Example: DLLName "Lib.dll" and ActionName "Open" give "Lib.dll|Open".
  ''' </summary>
  Public ReadOnly Property IconBindingName() As String
    Get
      Return DLLName + "|" + ActionName

    End Get
  End Property

  Public ReadOnly Property Category() As String
    Get
      Return m_Category
    End Get
  End Property

  Public ReadOnly Property MenuPath() As String
    Get
      Return m_MenuPath
    End Get
  End Property

  Public ReadOnly Property Keywords() As String
    Get
      Return m_Keywords
    End Get
  End Property

  Public ReadOnly Property Label() As String
    Get
      Return m_Label
    End Get
  End Property

  Public ReadOnly Property Remark() As String
    Get
      Return m_Remark
    End Get
  End Property

  Public ReadOnly Property Description() As String
    Get
      Return m_Description
    End Get
  End Property

  ''' <summary>
  ''' An explicit link wins. Otherwise the path is assembled from File2Base of the DLL name, then
  ''' the category, then the action name without its "RDEngineering_" prefix, then the full action
  ''' name plus ".html". Example: action "RDEngineering_Copy" in category "Files" ends in
  ''' "Files/Copy/RDEngineering_Copy.html".
  ''' </summary>
  Public ReadOnly Property HelpLink() As String
    Get
      If m_HelpLink <> "" Then Return m_HelpLink
      Dim [myBase] As String = "http://docs.vendor.example/help/fusion/"
      [myBase] += "RDAction/" + VBNetUtility.File2Base(m_DLLName) + "/" + m_Category + "/" + m_ActionName.Replace("RDEngineering_", "") + "/" + m_ActionName + ".html"
      Return [myBase]
    End Get
  End Property

  Public ReadOnly Property DLLName() As String
    Get
      Return m_DLLName
    End Get
  End Property

  Public ReadOnly Property DLLPath() As String
    Get
      Return m_DLLPath
    End Get
  End Property

  Public Property AdditionalArgs As Object()

  Private m_MyClassName As String

  Public Property MyClassName As String
    Get
      Return m_MyClassName
    End Get
    Set(value As String)
      m_MyClassName = value
    End Set
  End Property

  ''' <summary>
  ''' The Static local is held per instance and filled on first read, so later changes to
  ''' MyClassName are not seen. Example: "GardeFen.Configurator.RDFoundation.Copy" gives ".Copy".
  ''' </summary>
  Public ReadOnly Property MyClassNameFind As String
    Get
      Static ret As String
      If ret Is Nothing Then ret = MyClassName.Replace("GardeFen.Configurator.RDFoundation", "")
      Return ret
    End Get
  End Property


  Private m_Licensed As Boolean

  Public Property Licensed As Boolean
    Get
      Return m_Licensed
    End Get
    Set(value As Boolean)
      m_Licensed = value
    End Set
  End Property


  ''' <summary>
  ''' VB string comparison treats Nothing as "", so a Nothing key also gives False.
  ''' </summary>
  Public ReadOnly Property HasLockedKey() As Boolean
    Get
      Return (m_LockedKey <> "")
    End Get
  End Property


  Public ReadOnly Property LockedKey() As String
    Get
      Return m_LockedKey
    End Get
  End Property

#End Region


#Region "Public methods"

  ''' <summary>
  ''' Because keys are lowercased, names that differ only in case count as duplicates. The exception
  ''' goes to ErrHandlerRaise and the definition is not added.
  ''' </summary>
  Public Sub AddParDef(parDef As FMParDef)
    Try
5:      If m_ParDefs.Contains(parDef.ParName.ToLowerInvariant) Then
        Throw New Exception(parDef.ParName + " already defined (action " + ActionName)
      End If

10:     m_ParDefs.Add(parDef.ParName.ToLowerInvariant, parDef)

    Catch ex As Exception
      ErrHandlerRaise(ex, "")
    End Try
  End Sub

  ''' <summary>
  ''' Values come back in the order they were added.
  ''' </summary>
  Public Function GetParDefs() As IEnumerable
    Return m_ParDefs.Values
  End Function

  ''' <summary>
  ''' Keys keep the original casing but compare without case. AddParDef already rejects names that
  ''' differ only in case, so Add here does not collide.
  ''' </summary>
  Public Function ParDefsDict() As Dictionary(Of String, FMParDef)
    Dim ret As New Dictionary(Of String, FMParDef)(StringComparer.OrdinalIgnoreCase)

    For Each parDef As FMParDef In m_ParDefs.Values
      ret.Add(parDef.ParName, parDef)
    Next

    Return ret
  End Function

  ''' <summary>
  ''' With UseLikeOperator, parName is a VB Like pattern; for example "File*" matches "FileName".
  ''' Otherwise each name is compared through IsSameString.
  ''' </summary>
  Public Overloads Function HasParDefByName(parName As String, UseLikeOperator As Boolean) As Boolean
    For Each myParDef As FMParDef In m_ParDefs.Values
      If UseLikeOperator Then
        If myParDef.ParName Like parName Then Return True
      Else
        If IsSameString(myParDef.ParName, parName, True) Then Return True
      End If
    Next myParDef

    Return False
  End Function


  Public Function GetParDef(parName As String) As FMParDef
    ' ListDictionary's indexer returns Nothing for an absent key, so an unknown name yields
    ' Nothing, not an exception.
    Return DirectCast(m_ParDefs(parName.ToLowerInvariant), FMParDef)
  End Function

  ''' <summary>
  ''' Every non-empty filter must occur in at least one of six fields, and empty filters are skipped
  ''' and lower the required count. Example: {"copy", "", "xls"} needs 2 matches. If "copy" is in
  ''' Label and "xls" in DLLName, the result is True. If only one matches, it is False. An empty
  ''' array, or one holding only "", gives True.
  ''' </summary>
  Public Function KeywordFilterOk(KeywordFilters As String()) As Boolean
    Dim i As Integer
    Dim KeywordFilter As String
    Dim KeywordCount As Integer
    Dim NbKeyEmp As Integer

    If KeywordFilters Is Nothing Then
      Return False
    End If

    KeywordCount = KeywordFilters.Length
    For i = 0 To KeywordFilters.Length - 1
      KeywordFilter = KeywordFilters(i)
      If KeywordFilter = "" Then

        KeywordCount = KeywordCount - 1
      Else
        If IsLike(m_Category, KeywordFilter) _
          OrElse IsLike(m_Label, KeywordFilter) _
          OrElse IsLike(m_Description, KeywordFilter) _
          OrElse IsLike(m_Keywords, KeywordFilter) _
          OrElse IsLike(MyClassNameFind, KeywordFilter) _
          OrElse IsLike(m_DLLName, KeywordFilter) _
        Then
          NbKeyEmp = NbKeyEmp + 1
        Else

        End If
      End If
    Next

    If NbKeyEmp >= KeywordCount Then Return True

    Return False
  End Function

  ''' <summary>
  ''' A case-insensitive substring test that lowercases both strings with invariant culture. Unlike
  ''' the VB Like operator, it has no wildcards.
  ''' </summary>
  Private Function IsLike(LongString As String, ShortString As String) As Boolean
    Dim i As Integer


    i = LongString.ToLowerInvariant.IndexOf(ShortString.ToLowerInvariant)
    If i >= 0 Then
      Return True
    End If

    Return False
  End Function


#End Region

End Class
