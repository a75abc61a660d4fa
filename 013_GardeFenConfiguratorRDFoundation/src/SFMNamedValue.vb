''' <summary>
''' Pairs a name with an FMValue and supplies shared helpers that find an entry in an array by name,
''' ignoring case, then convert its value. Lookups scan in array order and stop at the first match.
''' Each typed getter reports a missing name or an unsuitable value through a fixed return value
''' rather than an exception, and two helpers convert between the array and a case-insensitive
''' dictionary.
''' </summary>
Public Structure SFMNamedValue
    Private ReadOnly m_Name As String
    Private ReadOnly m_Value As FMValue

    Sub New(ByVal name As String, ByVal value As FMValue)
        m_Name = name
        m_Value = value
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Value() As FMValue
        Get
            Return m_Value
        End Get
    End Property


    Public Shared Function GetValueByName(ByVal list As SFMNamedValue(), ByVal name As String) As FMValue
        For Each sVal As SFMNamedValue In list
            ' OrdinalIgnoreCase makes "Width" match "width", and an earlier entry hides any later
            ' one with the same name.
            If String.Compare(sVal.Name, name, StringComparison.OrdinalIgnoreCase) = 0 Then Return sVal.Value
        Next
        Return Nothing
    End Function

    Public Shared Function GetStringByName(ByVal list As SFMNamedValue(), ByVal name As String) As String
        Dim val As FMValue = GetValueByName(list, name)
        If val Is Nothing Then Return ""
        Return val.ToString()
    End Function


    Public Shared Function GetIntegerByName(ByVal list As SFMNamedValue(), ByVal name As String) As Integer
        Dim val As FMValue = GetValueByName(list, name)
        ' The sentinels are -1 for a missing name and -2 for a value that is not a base type. A
        ' stored value of -1 or -2 therefore looks the same as these cases.
        If val Is Nothing Then Return -1
        If Not val.IsBaseType Then Return -2
        Return val.Base.GetInt()
    End Function

    Public Shared Function GetDoubleByName(ByVal list As SFMNamedValue(), ByVal name As String) As Double
        Dim val As FMValue = GetValueByName(list, name)
        If val Is Nothing Then Return -1
        If Not val.IsBaseType Then Return -2
        Return val.Base.GetDbl()
    End Function


    Public Shared Function GetBooleanByName(ByVal list As SFMNamedValue(), ByVal name As String) As Boolean
        Dim val As FMValue = GetValueByName(list, name)
        ' A missing name and a value that is not a base type both give False, so the result cannot
        ' tell either case from a stored False.
        If val Is Nothing Then Return False
        If Not val.IsBaseType Then Return False
        Return val.Base.GetBool()
    End Function


    ''' <summary>
    ''' Returns Nothing only when no entry has the name; a matching entry whose value cannot be
    ''' converted gives an empty list instead.
    ''' </summary>
    Public Shared Function GetListOfStringDictionaryByName(ByVal list As SFMNamedValue(), ByVal name As String) As List(Of Dictionary(Of String, String))
        For Each sVal As SFMNamedValue In list
            If String.Compare(sVal.Name, name, StringComparison.OrdinalIgnoreCase) = 0 Then
                Return ToListOfStringDictionary(sVal)
            End If
        Next
        Return Nothing
    End Function


    Public Shared Function ToListOfStringDictionary(ByVal val As SFMNamedValue) As List(Of Dictionary(Of String, String))
        Dim fmVal As FMValue = val.Value
        Try
            ' Each Exit Try skips to the empty-list return, and the bare Catch does the same for
            ' any exception thrown during conversion.
            If fmVal Is Nothing Then Exit Try
            If fmVal.IsEmpty Then Exit Try
            If fmVal.IsListType = False Then Exit Try
            If fmVal.List.IsListOfStructures = False Then Exit Try
            Return fmVal.List.ToListOfStringDictionary()
        Catch
        End Try
        Return New List(Of Dictionary(Of String, String))
    End Function

    Public Shared Function ToNamedValueDictionary(ByVal list As SFMNamedValue()) As Dictionary(Of String, SFMNamedValue)
        Dim dictParams As New Dictionary(Of String, SFMNamedValue)(list.Length, StringComparer.OrdinalIgnoreCase) 'effettua uan copia dei parametri, usando una Dictionary su cui è impossibile aggiungere due parametri con lo stesso nome.
        For Each oNamedVal In list
            ' Add throws ArgumentException when two entries share a name under case-insensitive
            ' comparison.
            dictParams.Add(oNamedVal.Name, oNamedVal)
        Next
        Return dictParams
    End Function

    Public Shared Function ToNamedValueArray(ByVal dict As Dictionary(Of String, SFMNamedValue)) As SFMNamedValue()
        ' The upper bound is Count - 1, so an empty dictionary gives a bound of -1 and a
        ' zero-length array. Element order follows the dictionary's Values enumeration.
        Dim listParams(dict.Count - 1) As SFMNamedValue
        dict.Values.CopyTo(listParams, 0)
        Return listParams
    End Function

End Structure
