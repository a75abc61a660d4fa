Imports Xunit
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic

''' <summary>
''' Library functions on files, ranges and lists of structures, evaluated through the EL.
''' </summary>
Public Class ELFileAndListFunctionTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own pair of environments,
    ''' filled by the constructor.
    ''' </summary>
    Private ReadOnly m_Sem As New FMSemanticEnv()
    Private ReadOnly m_Run As New FMRuntimeEnv()

    Public Sub New()
        ' Declares structure type Part with one double field Length, then list type Parts of Part,
        ' then a variable parts of that list type.
        m_Sem.AddType(FMType.NewStructureType("Part"))
        m_Sem.AddField("Part", New FMField("Length", "double", False))
        m_Sem.AddType(FMType.NewListType("Parts", "Part"))
        m_Sem.AddVar(New FMVar("parts", "Parts"))
        ' At run time parts is an empty list, so each list-of-structures call below works on zero
        ' items.
        m_Run.AddVar("parts", FMValue.EmptyListValue("Parts", "Part"))
    End Sub

    Private Function Eval(ByVal expr As String) As String
        Return EL.EvalDirect(expr, m_Sem, m_Run).ToString()
    End Function

    <Fact>
    Public Sub DecimalRangeCountsDown()
        ' Start 5, end 1 and step -1 give an inclusive descending range, so both ends appear.
        Assert.Equal("VECTOR { 5, 4, 3, 2, 1 }", Eval("DecimalRange(5,1,-1)"))
    End Sub

    <Fact>
    Public Sub FilesAreReleasedAndReplaced()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        Try
            ' A key line without the wanted column fails, and the file is not left open.
            Dim table As String = IO.Path.Combine(dir, "t.txt")
            ' Line k1 has columns a and b after its key, and line k2 has only x. Column 2 of k1 is
            ' b, but column 3 of k2 lies past the end of its line.
            IO.File.WriteAllText(table, "k1 a b" & vbLf & "k2 x" & vbLf)
            Assert.Equal("b", Eval("LookupTableByKey(""" & table & """, ""k1"", 2)"))
            Assert.ThrowsAny(Of Exception)(Function() Eval("LookupTableByKey(""" & table & """, ""k2"", 3)"))
            ' False with a zero timeout shows that the failed lookup did not leave the table open.
            Assert.Equal("False", Eval("IsFileLocked(""" & table & """, 0)"))
            ' Decoded data replaces a longer file whole.
            Dim dest As String = IO.Path.Combine(dir, "d.bin")
            ' The destination starts at 20 bytes. The returned 5 is the written length, and the
            ' file then holds only the asserted text, so the old tail must be gone.
            IO.File.WriteAllText(dest, New String("A"c, 20))
            Assert.Equal("5", Eval("ConvertFileToFile(""aGVsbG8="", """ & dest & """, ""BASE64-TO-BINARY"")"))
            Assert.Equal("hello", IO.File.ReadAllText(dest))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub IsFileLockedWaitsForTheFileToBeReleased()
        ' GetTempFileName creates an empty file. The stream below opens it with FileShare.None, so
        ' any other open fails while the stream is held.
        Dim locked As String = IO.Path.GetTempFileName()
        Try
            ' The file is held for 1.3 s of the 2 s timeout.
            Dim holder As New IO.FileStream(locked, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            ' The one-shot timer closes the stream on a pool thread after 1300 ms, and
            ' Timeout.Infinite keeps it from repeating. IsFileLocked with 2000 ms must keep trying
            ' past that point in order to return False.
            Dim release As New Threading.Timer(Sub(s) holder.Close(), Nothing, 1300, Threading.Timeout.Infinite)
            Assert.Equal("False", Eval("IsFileLocked(""" & locked & """, 2000)"))
            release.Dispose()
        Finally
            IO.File.Delete(locked)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyListsOfStructuresAreAccepted()
        ' Each source array holds one value, yet the result follows the empty parts list and
        ' counts 0. The calls must accept an empty list rather than fail.
        Assert.Equal("0", Eval("Count(StrArrayToListOfStructs(parts, ""Length"", SplitStr(""1"", "","", """")))"))
        Assert.Equal("0", Eval("Count(DblArrayToListOfStructs(parts, ""Length"", NewListDbl(1)))"))
        ' Index 0 of an empty list takes the fallback path. The value still carries the item type
        ' Part as its TypeName.
        Assert.Equal("Part", EL.EvalDirect("SafeListItem(parts, 0, """")", m_Sem, m_Run).TypeName)
        Assert.Equal("Part", EL.EvalDirect("SafeListItemFieldValue(parts, 0, ""Length"", """")", m_Sem, m_Run).TypeName)
    End Sub

End Class
