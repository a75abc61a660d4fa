''' <summary>
''' Round-trips FMValue data through BLFMValues: a named structure holding a string, an integer and
''' a list of strings is written to an XML node and read back, and lists of two-string lists are
''' written as a JSON hash and read back as key/value structures. The JSON tests also check that
''' quotes and backslashes in values come back unchanged, and that nested objects and arrays in the
''' input are left out, both under the "(KEYVALUE)" reading and the "(MATRIX)" reading, which gives
''' each entry as a two-item list.
''' </summary>
Public Class BLFMValuesTests

    <Fact>
    Public Sub StructureWithListRoundTripsThroughXml()
        ' EmptyListValue takes the list's type name and its element type name.
        Dim tags As FMValue = FMValue.EmptyListValue("string[]", "string")
        tags.List.Add(FMValue.NewString("steel"))
        ' The leading and trailing spaces are checked after the round trip, so the XML form must
        ' keep them.
        tags.List.Add(FMValue.NewString(" with spaces "))
        Dim part As FMValue = FMValue.EmptyStructureValue("Part")
        part.Structure.AddField("Code", FMValue.NewString("P-1"))
        part.Structure.AddField("Qty", FMValue.NewInteger(3))
        part.Structure.AddField("Tags", tags)

        Dim dom As New Xml.XmlDocument()
        ' The name "my part" contains a space, and it must still come back unchanged.
        dom.AppendChild(BLFMValues.CreateNodeNamedValue(dom, New SFMNamedValue("my part", part)))
        Dim back As SFMNamedValue = Nothing
        ' Reading back uses a fresh semantic environment with no Part type declared, yet the
        ' structure returns with its type name and fields.
        BLFMValues.GetSFMNamedValueFromNode(New FMSemanticEnv(), dom.DocumentElement, back)

        Assert.Equal("my part", back.Name)
        Assert.True(back.Value.IsStructureType)
        Assert.Equal("Part", back.Value.TypeName)
        Assert.Equal("P-1", back.Value.Structure("Code").Base.GetStr())
        Assert.Equal(3, back.Value.Structure("Qty").Base.GetInt())
        Dim backTags As FMValue = back.Value.Structure("Tags")
        Assert.True(backTags.IsListType)
        Assert.Equal(2, backTags.List.Count)
        Assert.Equal(" with spaces ", backTags.List.Item(1).Base.GetStr())
    End Sub

    <Fact>
    Public Sub KeyValueListRoundTripsThroughJson()
        ' Each entry is a two-string list, key first and value second.
        Dim pairs As FMValue = FMValue.EmptyListValue("string[][]", "string[]")
        For Each kv As String() In {New String() {"width", "120"}, New String() {"material", "S235"}}
            Dim pair As FMValue = FMValue.EmptyListValue("string[]", "string")
            pair.List.Add(FMValue.NewString(kv(0)))
            pair.List.Add(FMValue.NewString(kv(1)))
            pairs.List.Add(pair)
        Next

        Dim json As String = BLFMValues.ToJSONHash(pairs).ToString()
        ' "(KEYVALUE)" reads each JSON entry back as a structure with fields "key" and "value".
        Dim back As FMValue = BLFMValues.FromJSONHash(json, "(KEYVALUE)")

        Assert.Equal(2, back.List.Count)
        Assert.Equal("width", back.List.Item(0).Structure("key").Base.GetStr())
        Assert.Equal("120", back.List.Item(0).Structure("value").Base.GetStr())
        Assert.Equal("S235", back.List.Item(1).Structure("value").Base.GetStr())
    End Sub

    <Fact>
    Public Sub JsonKeepsQuotesAndBackslashesAndSkipsNestedValues()
        Dim pairs As FMValue = FMValue.EmptyListValue("string[][]", "string[]")
        Dim pair As FMValue = FMValue.EmptyListValue("string[]", "string")
        pair.List.Add(FMValue.NewString("file"))
        ' The value holds backslashes and double quotes, both of which JSON must escape.
        pair.List.Add(FMValue.NewString("C:\parts\""big"".par"))
        pairs.List.Add(pair)
        Dim back As FMValue = BLFMValues.FromJSONHash(BLFMValues.ToJSONHash(pairs).ToString(), "(KEYVALUE)")
        Assert.Equal("C:\parts\""big"".par", back.List.Item(0).Structure("value").Base.GetStr())

        ' Of the three entries, only "name" has a plain string value; the nested object and the
        ' array are dropped, so "bolt" comes back as item 0.
        Dim json As String = "{""size"": {""w"": 1}, ""tags"": [""a""], ""name"": ""bolt""}"
        Assert.Equal("bolt", BLFMValues.FromJSONHash(json, "(KEYVALUE)").List.Item(0).Structure("value").Base.GetStr())
        Assert.Equal("bolt", BLFMValues.FromJSONHash(json, "(MATRIX)").List.Item(0).List.Item(1).Base.GetStr())
    End Sub

End Class
