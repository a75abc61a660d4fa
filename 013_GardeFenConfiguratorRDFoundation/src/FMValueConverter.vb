' Reads any JSON token into an FMValue. Arrays become string-typed lists and objects become
' structures with one field per property. Scalars map to the FMValue kind that matches their token
' type. Each array item and property value goes through ToObject, so nested JSON gives nested
' values.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports GardeFen.VisualBasic.Utility

Public Class FMValueConverter : Inherits Newtonsoft.Json.JsonConverter

  ''' <summary>
  ''' Matches FMValue itself only, not types derived from it.
  ''' </summary>
  Public Overrides Function CanConvert(objectType As Type) As Boolean
    Return (objectType Is GetType(FMValue))
  End Function


  Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As [Object], serializer As JsonSerializer) As [Object]
    Dim value As FMValue = FMValue.NewString("")

    Dim token As JToken = JToken.Load(reader)

    ' Example: 3 reads as an integer value and 3.0 as a double. An integer token outside the Int32
    ' range makes Value(Of Integer) throw. Null and other kinds fall to the last case and become a
    ' string made by CSafeStr.
    Select Case token.Type
      Case JTokenType.Array
        value = FMValue.EmptyListValue("string[]", "string")
        Dim arr As JArray = DirectCast(token, JArray)
        Dim lst As IEnumerable(Of FMValue) = arr.Children().Select(Function(c) c.ToObject(Of FMValue)())
        value.List.AddRange(lst)

      Case JTokenType.Object
        value = FMValue.EmptyStructureValue("tmpStruct")
        ' Reading properties one by one
        Dim s As JObject = CType(token, JObject)
        For Each fld As JProperty In s.Properties()
          Dim colItem As FMValue = fld.Value.ToObject(Of FMValue)()
          value.Structure.AddField(fld.Name, colItem)
        Next

      Case JTokenType.String
        value = FMValue.NewString(token.Value(Of String)())

      Case JTokenType.Float
        value = FMValue.NewDouble(token.Value(Of Double)())

      Case JTokenType.Integer
        value = FMValue.NewInteger(token.Value(Of Integer)())

      Case JTokenType.Boolean
        value = FMValue.NewBoolean(token.Value(Of Boolean)())

      Case JTokenType.Date
        value = FMValue.NewDate(token.Value(Of DateTime)())

      Case Else ' JTokenType.Null, JTokenType.None, etcetera
        value = FMValue.NewString(CSafeStr(token.Value(Of Object)()))

    End Select

    Return value
  End Function


  Public Overrides Sub WriteJson(writer As JsonWriter, value As [Object], serializer As JsonSerializer)
    Throw New NotImplementedException()
  End Sub

End Class
