Imports System.Reflection
Imports System.ComponentModel
Imports System.Collections.Generic
Imports GardeFen.VisualBasic.Utility

Namespace Enumerate

  ''' <summary>
  ''' Converts between enum values and their DescriptionAttribute text. Two per-type tables are
  ''' built once in the shared constructor, and only for the enum types listed there. Any other enum
  ''' type goes through reflection on every call.
  ''' </summary>
  Public Class Support

    'questo codice serve per cachare le coppie enum description, 
    'perche' altrimente ogni volta che si converte da enum a description, 
    'si perde tempo a far girare la riflessione.

    Public Shared Function GetDescriptionFromEnum(ByVal value As [Enum]) As String
      Try
10:     Dim oEnumType As Type
        oEnumType = value.GetType()

20:     Dim oDic As IDictionary
        ' Tables are keyed by Type.Name alone. Two enum types with the same name in different
        ' namespaces get one entry, and only the first one populated fills it.
        oDic = Support.GetEnumToDesCacheDictionary(oEnumType)
        ' A cached table holds every defined member. An undefined numeric value therefore gives
        ' Nothing here rather than falling through to reflection.
        If oDic IsNot Nothing Then
30:       Return CType(oDic(value), String)
        End If

        'se non c'e il dic (non dovrebbe accadere!) torniamo il modo vecchio fatto di reflection
40:     Return _GetDescriptionFromEnum(value)
      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
      Return ""
    End Function

    ''' <summary>
    ''' Returns the first DescriptionAttribute text, or the member name when there is none. A value
    ''' that is not a single named member has no matching field, so GetField gives Nothing and the
    ''' call ends in the error handler.
    ''' </summary>
    Private Shared Function _GetDescriptionFromEnum(ByVal value As [Enum]) As String
      Try
10:     Dim type = value.GetType()
15:     Dim fi As FieldInfo = value.GetType().GetField(value.ToString())
20:     Dim attributes() As DescriptionAttribute = CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If (attributes.Length > 0) Then
30:       Return attributes(0).Description
        Else
40:       Return value.ToString()
        End If
      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
      Return Nothing
    End Function

    ''' <summary>
    ''' Returns defEnum only if the lookup throws. A Nothing result from the lookup is returned as
    ''' is.
    ''' </summary>
    Public Shared Function SafeGetEnumFromDescription(ByVal oEnumType As Type, ByVal des As String, ByVal defEnum As [Enum]) As [Enum]
      Dim oRes As [Enum]
      Try
        oRes = GetEnumFromDescription(oEnumType, des)
      Catch ex As Exception
        oRes = defEnum
      End Try
      Return oRes
    End Function
    ' returns the first [Enum] of the type specified that matches the
    ' description provided.
    Public Shared Function GetEnumFromDescription(ByVal oEnumType As Type, ByVal des As String) As [Enum]
      Dim value As [Enum]
      Try
        'se il dizionario é gia caricato lo usiamo e lo consideriamo sempre assoluto
        Dim oDic As IDictionary
        ' Cached keys are lowercased descriptions, so this path ignores case. The reflection loop
        ' below is case-sensitive. A Nothing des fails at ToLowerInvariant and goes to the
        ' handler.
        oDic = Support.GetDesToEnumCacheDictionary(oEnumType)
        If oDic IsNot Nothing Then
          Dim oItem As [Enum]
          'la description case insensitive
          oItem = CType(oDic(des.ToLowerInvariant()), [Enum])
          If oItem IsNot Nothing Then
            Return oItem
          End If
        End If

        'se non riusciamo ad usare il dic (strano) o non troviamo la descrizione cerchiamo con il vecchio stile
        'questo serve se abbiamo aggiunto enum al volo e non abbiamo ricaricato il dictionary
        Dim oRes As [Enum]
        ' Runs for uncached types and for cached types that miss. It also matches by member name,
        ' which the cache never holds. GetValues orders members by value, so the first match in
        ' that order wins.
        For Each oRes In [Enum].GetValues(oEnumType)
          Dim fi As FieldInfo = oEnumType.GetField(oRes.ToString())
          Dim attributes() As DescriptionAttribute = CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
          If (attributes.Length > 0) Then
            If String.Compare(attributes(0).Description, des) = 0 Then
              Return oRes
            End If
          End If
          If String.CompareOrdinal(oRes.ToString, des) = 0 Then
            Return oRes
          End If
        Next
        Throw New Exception("Problem on GetEnumFromDescription ( " & oEnumType.ToString & "," & des)
      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try

      Return Nothing
    End Function

    ''' <summary>
    ''' controlla se esiste un enum del tipo indicato con quella descrizione
    ''' </summary>
    ''' <param name="oEnumType"></param>
    ''' <param name="des"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExistEnumFromDescription(ByVal oEnumType As Type, ByVal des As String) As Boolean
      Try
        'se il dizionario é gia caricato lo usiamo e lo consideriamo sempre assoluto
        Dim oDic As IDictionary
        oDic = Support.GetDesToEnumCacheDictionary(oEnumType)
        ' Cached types are answered only from the cache. A member name that differs from its
        ' description returns False here, although GetEnumFromDescription would find it by name.
        If oDic IsNot Nothing Then
          Dim oItem As [Enum]
          'la description case insensitive
          oItem = CType(oDic(des.ToLowerInvariant()), [Enum])
          If oItem IsNot Nothing Then
            Return True
          Else
            Return False
          End If
        End If

        'se non riusciamo ad usare il dic (strano) o non troviamo la descrizione cerchiamo con il vecchio stile
        'questo serve se abbiamo aggiunto enum al volo e non abbiamo ricaricato il dictionary
        Dim oRes As [Enum]
        For Each oRes In [Enum].GetValues(oEnumType)
          Dim fi As FieldInfo = oEnumType.GetField(oRes.ToString())
          Dim attributes() As DescriptionAttribute = CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
          If (attributes.Length > 0) Then
            If String.Compare(attributes(0).Description, des) = 0 Then
              Return True
            End If
          End If
          If String.CompareOrdinal(oRes.ToString, des) = 0 Then
            Return True
          End If
        Next
        Return False
      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
      Return False
    End Function

    ''' <summary>
    ''' Both tables must exist before any PopulateCachesForEnum call. Enum types not listed here are
    ''' never cached.
    ''' </summary>
    Shared Sub New()
      Try
100:    m_enum_to_des_cache = New Hashtable
200:    m_des_to_enum_cache = New Hashtable
300:    PopulateCachesForEnum(GetType(E_EXP_TYPE))
310:    PopulateCachesForEnum(GetType(TypeRD.E_SUBTYPE))
320:    PopulateCachesForEnum(GetType(TypeRD.E_BASETYPE))
330:    PopulateCachesForEnum(GetType(E_THREESTATE_VALUE))
340:    PopulateCachesForEnum(GetType(TypeRD.E_UIType))
350:    PopulateCachesForEnum(GetType(Log.E_WARNING_TYPE))

      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
    End Sub
    Private Shared Sub PopulateCachesForEnum(ByVal enumType As Type)
      'serve a cachare la coppia con key = type piu descrizione a per convertire da enum a description
      If Not m_enum_to_des_cache.Contains(enumType.Name) Then
        ' Boxed enums with the same type and underlying value are equal keys, so an aliased
        ' member is entered once.
        Dim oChashTbleEnumToDes As New Hashtable([Enum].GetValues(enumType).Length)
        For Each oEnum As [Enum] In [Enum].GetValues(enumType)
          If Not oChashTbleEnumToDes.Contains(oEnum) Then oChashTbleEnumToDes.Add(oEnum, _GetDescriptionFromEnum(oEnum))
        Next
        'a questo punto aggiungo l'hashtable con lidentificatore enumtype name
        'e' = 1 --> creo la tavola (che e una ref)
        m_enum_to_des_cache.Add(enumType.Name, oChashTbleEnumToDes)
      End If

      'serve a cachare la coppia con key= type piu description per convertire da description a enumum
      If Not m_des_to_enum_cache.Contains(enumType.Name) Then
        Dim oChashTbleDesToEnum As New Hashtable([Enum].GetValues(enumType).Length)
        ' Two members whose descriptions are equal after lowercasing make Add throw; an aliased
        ' member, which repeats its value's description, is entered once.
        For Each oEnum As [Enum] In [Enum].GetValues(enumType)
          'le description sono case insensitive
          Dim sDes As String = _GetDescriptionFromEnum(oEnum).ToLowerInvariant()
          If oChashTbleDesToEnum.Contains(sDes) AndAlso oChashTbleDesToEnum(sDes).Equals(oEnum) Then Continue For
          oChashTbleDesToEnum.Add(sDes, oEnum)
        Next
        'a questo punto aggiungo l'hashtable con lidentificatore enumtype name
        'e' = 1 --> creo la tavola (che e una ref)
        m_des_to_enum_cache.Add(enumType.Name, oChashTbleDesToEnum)
      End If
    End Sub
    Private Shared Function GetEnumToDesCacheDictionary(ByVal enumType As Type) As IDictionary
      Try
        ' The Hashtable indexer gives Nothing for a missing key, so an uncached type returns
        ' Nothing, not an exception.
        Return CType(m_enum_to_des_cache(enumType.Name), IDictionary)
      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
      Return Nothing
    End Function
    Private Shared Function GetDesToEnumCacheDictionary(ByVal enumType As Type) As IDictionary
      Try
        Return CType(m_des_to_enum_cache(enumType.Name), IDictionary)
      Catch ex As Exception
        VBNetUtility.ErrHandlerRaise(ex, "")
      End Try
      Return Nothing
    End Function

    Private Shared ReadOnly m_enum_to_des_cache As IDictionary
    Private Shared ReadOnly m_des_to_enum_cache As IDictionary
    'unico contenitore che contiene tutti gli hashtable
    Private Shared ReadOnly m_enum_cache As IDictionary

  End Class
End Namespace
