Imports System.IO
Imports System.IO.Compression
Imports Xunit
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.ExpressionLanguage.ELLogic

''' <summary>
''' The library functions that read values out of XML text and Excel files, called through the EL.
''' </summary>
Public Class ELDataFunctionTests

    ''' <summary>
    ''' Evaluates with empty environments, so an expression can use only literals and library
    ''' functions. Returns the text form of the value.
    ''' </summary>
    Private Shared Function Eval(ByVal expr As String) As String
        Return EL.EvalDirect(expr, New FMSemanticEnv(), New FMRuntimeEnv()).ToString()
    End Function

    <Fact>
    Public Sub StructListOfLeafElementsHoldsEveryElement()
        ' The XML holds two bolt elements under parts, and the path selects both leaf elements.
        ' Count of the resulting list must be 2, not 1.
        Assert.Equal("2", Eval("Count(XmlGetStructList(""<parts><bolt>M6</bolt><bolt>M8</bolt></parts>"", ""/parts/bolt"", False))"))
    End Sub

    <Fact>
    Public Sub ExcelCellsAreFoundWrittenInLowercase()
        ' A fresh name in the temp folder keeps parallel runs from sharing a workbook. The Finally
        ' block deletes it even when an assertion fails.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Try
            ' Row 1 holds 5 in A1 and 7 in B1, given as inline values with no shared strings part.
            WriteSheet(file, "<row r=""1""><c r=""A1""><v>5</v></c><c r=""B1""><v>7</v></c></row>")
            ' The reference is written in lowercase. ExcelValue must still match the r attribute
            ' B1 and return 7.
            Assert.Equal("7", Eval("ExcelValue(""" & file & """, ""b1"")"))
            ' a1:b1 spans one row of two cells, so [0][1] is row 0, column 1, which is B1 and its
            ' 7.
            Assert.Equal("7", Eval("ExcelRange(""" & file & """, ""a1:b1"")[0][1]"))
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>Writes a workbook of one sheet whose sheetData holds the given rows.</summary>
    Private Shared Sub WriteSheet(ByVal file As String, ByVal rows As String)
        ' The parts chain the package together: content types, the root relationship to the
        ' workbook, the workbook's sheet list, its relationship to sheet1, and the sheet itself
        ' with the caller's rows spliced into sheetData.
        Dim parts As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" & rows & "</sheetData></worksheet>"}}
        ' ZipArchiveMode.Create makes a new file. The archive is complete on disk only after this
        ' Using block disposes it.
        Using zip As ZipArchive = ZipFile.Open(file, ZipArchiveMode.Create)
            For Each part In parts
                ' In Create mode only one entry stream may be open at a time. Each writer is
                ' therefore closed before the next entry is created, and closing it flushes the
                ' text into its entry.
                Using w As New StreamWriter(zip.CreateEntry(part.Key).Open())
                    w.Write(part.Value)
                End Using
            Next
        End Using
    End Sub

End Class
