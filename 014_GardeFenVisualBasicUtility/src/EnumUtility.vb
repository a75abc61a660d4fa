' Maps enum values to and from the text of their DescriptionAttribute, falling back to the member
' name when no description is present.
Imports System.Reflection
Imports System.ComponentModel

Public Module EnumUtility
    ''' <summary>
    ''' The field is found by the name ToString gives. An undefined value or a combined flags value
    ''' has no such field, so fi is Nothing and the error goes to ErrHandlerRaise.
    ''' </summary>
    Public Function GetDescriptionFromEnum(ByVal value As [Enum]) As String
        Try
10:         Dim fi As FieldInfo = value.GetType().GetField(value.ToString())
20:         Dim array As DescriptionAttribute() =
                        CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False),
                              DescriptionAttribute())

            If array.Length > 0 Then
30:             Return array(0).Description
            Else
40:             Return value.ToString()
            End If
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return ""
    End Function

    Public Function GetEnumFromDescription(ByVal oEnumType As Type, ByVal des As String) As [Enum]
        Try
            For Each oEnumValue As [Enum] In [Enum].GetValues(oEnumType)
                Dim fi As FieldInfo = oEnumType.GetField(oEnumValue.ToString())
                Dim array As DescriptionAttribute() =
                            CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False),
                                  DescriptionAttribute())
                ' Each value is tested by description, then by name, in GetValues order, so the
                ' first match wins; no match returns Nothing.
                If array.Length > 0 AndAlso array(0).Description = des Then Return oEnumValue

                If oEnumValue.ToString = des Then Return oEnumValue
            Next
        Catch ex As Exception
            ErrHandlerRaise(ex, "")
        End Try
        Return Nothing
    End Function
End Module
