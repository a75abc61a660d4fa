' Provides shared functions for an expression language that query XML with XPath, read cells,
' ranges and sheet extents from Excel workbooks, and report facts about the process, user, screen
' and operating system. The three Excel readers follow the same sequence: resolve the path, build
' a reader configuration with an optional decrypted password, split an optional sheet prefix from
' the reference, walk sheets with NextResult until the prefix matches, then count rows from 1 with
' Read. The members keep no shared state between calls. Option Compare Text makes the string = and
' <> comparisons here case-insensitive, so a sheet prefix matches the workbook's sheet name
' regardless of case.
Option Compare Text

Imports GardeFen.Configurator
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.VisualBasic.Utility.DBUtil
Imports GardeFen.VisualBasic.Utility.DateUtil
Imports GardeFen.VisualBasic.Utility.EncodingUtil
Imports GardeFen.VisualBasic.Utility.HTTPUtil
Imports System.Globalization
Imports GardeFen.VisualBasic.Utility.JSONUtil
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader
Imports GardeFen.VisualBasic.Utility.CryptUtility
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Public Class RDBasicFunctions


    '#############################################################################################################
    ' XML QUERY ROUTINES
    '#############################################################################################################

    <Description("Extract data from XML as list of structures using an XPath expression, AttribMode= false fields are subelements, true fields are attributes. Options: (WITHPARENT) = Read 'xxx_parent' fields")> <Category("Query/XML")> <LicenseLevel(3)>
    Public Shared Function XmlGetStructList(ByVal xmldata As String, ByVal xpath As String, ByVal AttribMode As Boolean, Optional ByVal Options As String = "") As FMValue
        ' The empty list is returned when nothing matches and also when any failure other than an
        ' XPathException occurs.
        Dim tmpList As FMValue = FMValue.EmptyListValue("tmpList", "tmpStruct") ' Empty List

        Try
            Dim sreader As New StringReader(xmldata)
            Dim xdoc As New XPathDocument(sreader)
            Dim nav As XPathNavigator = xdoc.CreateNavigator()
            Dim expr As XPathExpression = CompileXPathWithNamespace(nav, xpath)
            ' The expression is evaluated before its return type is checked. For a non-node-set
            ' expression such as count(//a), the plain Exception thrown below is caught by the
            ' general handler, so the caller gets the empty list and not this message.
            Dim iterator As Object = nav.Evaluate(expr)
            If expr.ReturnType <> XPathResultType.NodeSet Then
                Throw New Exception("XPath must select one or more element nodes")
            End If

            ' Cycle and convert all nodes
            ' ---------------------------------------------------------------
            Dim nodes As XPathNodeIterator = CType(iterator, XPathNodeIterator)

            ' Empty Result
            If nodes.Count = 0 Then Return tmpList

            ' Include PARENT ?
            Dim readparent As Boolean = IsTagInString(Options, "(WITHPARENT)")

            ' Each selected node becomes one struct. ElementName is always its first field; the
            ' fields after it depend on AttribMode.
            While nodes.MoveNext()
                Dim nodeStr As String = nodes.Current().OuterXml
                Dim fieldNames As New List(Of String) ' Fields in temporary structure
                Dim fieldValues As New List(Of FMValue) ' Fields values in temporary structure
                Dim tmpStruct As FMValue = Nothing

                ' The node's OuterXml is re-parsed into its own XmlDocument, so the fields read
                ' below come from a detached copy. If the XPath selects attributes or text nodes,
                ' LoadXml fails on their OuterXml and the whole call yields the empty list.
                Dim xmlDoc = New XmlDocument()
                xmlDoc.LoadXml(nodeStr)


                ' For a document built from an element's OuterXml, the first child is that element
                ' itself.
                Dim element As XmlNode = xmlDoc.ChildNodes(0)

                fieldNames.Add("ElementName")
                fieldValues.Add(FMValue.NewString(element.Name))

                ' ATTRIBUTE MODE -----------------------------------------------------
                If AttribMode = True Then
                    ' Element Attributes
                    For Each attrib As XmlAttribute In element.Attributes
                        ' Attribute names become field names unchanged and are added in document
                        ' order. An attribute named ElementName or InnerText is added alongside
                        ' the fixed field of that name.
                        fieldNames.Add(attrib.Name)
                        fieldValues.Add(FMValue.NewString((attrib.Value)))
                    Next
                    ' Element Text (if any)
                    fieldNames.Add("InnerText")
                    ' InnerText concatenates the text of all descendants, not only direct text
                    ' children.
                    fieldValues.Add(FMValue.NewString(element.InnerText))

                    ' InnerXml is added only when the element has children, so structs in the same
                    ' list can carry different field sets.
                    If element.HasChildNodes = True Then
                        fieldNames.Add("InnerXml")
                        fieldValues.Add(FMValue.NewString(element.InnerXml))
                    End If

                    ' Element Parent Node  (if not XMLDOC) -----------------------------
                    If readparent = True Then

                        Dim parent As XmlNode = Nothing
                        ' A clone is moved so that the iterator's current position, which MoveNext
                        ' continues from, is not disturbed.
                        Dim parentNav As XPathNavigator = nodes.Current.Clone()

                        ' For the document element, the parent is the document root. The whole
                        ' document is then re-parsed and its first child is taken as the parent.
                        If parentNav.MoveToParent() Then
                            Dim parentStr As String = parentNav.OuterXml
                            Dim xmlDoc2 = New XmlDocument()
                            xmlDoc2.LoadXml(parentStr)
                            parent = xmlDoc2.ChildNodes(0)
                        End If
                        If Not parent Is Nothing Then
                            fieldNames.Add("ElementName_parent")
                            fieldValues.Add(FMValue.NewString(parent.Name))
                            For Each attrib As XmlAttribute In parent.Attributes
                                ' Parent attributes get a suffix so they don't collide with the
                                ' element's own: id on the parent becomes id_parent.
                                fieldNames.Add(attrib.Name & "_parent")
                                fieldValues.Add(FMValue.NewString((attrib.Value)))
                            Next
                        End If
                    End If

                    tmpStruct = New FMValue("tmpStruct", fieldNames, fieldValues)

                    ' ELEMENT MODE -----------------------------------------------------
                Else
                    ' Read all subelements as fields
                    For Each subElement As XmlNode In element.ChildNodes
                        ' Element mode reads direct children only; the element's own attributes
                        ' are not read. Text and other non-element children are iterated too and
                        ' appear under names such as #text.
                        Dim innerXml As String = CSafeStr(subElement.InnerXml).Trim()

                        ' Field is Node with XML
                        ' ----------------------------------------------------------
                        If innerXml.StartsWith("<") Then
                            fieldNames.Add(subElement.Name & "_InnerXml")
                            fieldValues.Add(FMValue.NewString(innerXml))
                            ' Field is TextNode 
                            ' ----------------------------------------------------------
                        Else
                            fieldNames.Add(subElement.Name)
                            fieldValues.Add(FMValue.NewString(subElement.InnerText))
                        End If

                            ' Subelement have attributes ?
                        If subElement.Attributes IsNot Nothing AndAlso subElement.Attributes.Count > 0 Then
                            For Each attrib As XmlAttribute In subElement.Attributes
                                fieldNames.Add(subElement.Name & "_" & attrib.Name)
                                fieldValues.Add(FMValue.NewString(attrib.Value))
                            Next
                        End If
                    Next
                    tmpStruct = New FMValue("tmpStruct", fieldNames, fieldValues)
                End If

                tmpList.List.Add(tmpStruct)

            End While

            Return tmpList

        Catch ex As XPathException
            ' Errors in compiling or evaluating the XPath are passed on to the caller, unlike all
            ' other failures.
            Throw ex
        Catch ex As Exception
            Return tmpList ' Return empty list
        End Try
    End Function


    <Description("Extract text from XML/HTML string, removing all tags, all escaped characters are converted to unicode text")> <Category("Query/XML")> <LicenseLevel(3)>
    Public Shared Function XmlText(ByVal xmldata As String) As String
        Try
            ' The lazy pattern removes each tag up to its first closing bracket, so "a<b>c</b>"
            ' becomes "ac". Because . does not match a newline here, a tag that spans lines is
            ' left in place.
            Dim notagval As String = System.Text.RegularExpressions.Regex.Replace(xmldata, "<.*?>", "")
            ' Decoding comes after stripping, so an escaped "&lt;b&gt;" survives as the literal
            ' text "<b>" instead of being removed as a tag.
            Return HtmlDecode(notagval) ' Convert escapes to utf-8 chars
        Catch ex As Exception
            ' Regex.Replace throws on a Nothing input, and that exception reaches the caller.
            Throw ex
        End Try
    End Function


    '#############################################################################################################
    ' EXCEL QUERY ROUTINES
    '#############################################################################################################

    <Description("Read a cell value from Excel, cell example: [ A1, mysheet!C5, 2!F1, $AZ$12 ] Options: (PASSWORD=xxx)")> <Category("Query/Excel")> <LicenseLevel(2)>
    Public Shared Function ExcelValue(ByVal xlsfile As String, ByVal cell As String, Optional ByVal options As String = "", Optional ByVal env As FMRuntimeEnv = Nothing) As FMValue
        ResolveFile(xlsfile, env)

        Dim conf As New ExcelReaderConfiguration  ' Mode by default read all columns 

        ' Open Password protected XLS ?
        '---------------------------------------------------------------------------------
        Dim pass As String = ""
        ' The PASSWORD tag value is passed through SmartAutoDecrypt before the reader gets it.
        If DecodeTagInString(options, "(PASSWORD=", pass) Then
            pass = SmartAutoDecrypt(pass)
            conf.Password = pass
        End If

        ' Exact Sheet name required ?
        '---------------------------------------------------------------------------------
        Dim sheetname As String = ""
        ' Sheet positions are counted from 1, matching a numeric prefix such as 2!F1.
        Dim currsheet As Integer = 1
        If cell.Contains("!") Then
            sheetname = cell.Split("!".ToCharArray)(0)
            cell = cell.Split("!".ToCharArray)(1)
        End If

        ' Get Cell Address
        '---------------------------------------------------------------------------------
        Dim match As Match = Regex.Match(cell, "[$]?(?<col>[A-Z]+)[$]?(?<row>\d+)", RegexOptions.IgnoreCase)

        Dim rowindex As Integer
        Dim column As String
        Try
            rowindex = CSafeInt(match.Groups("row").Value)
            column = match.Groups("col").ToString.ToUpperInvariant
        Catch
            Throw New ArgumentException("ExcelValue: Cannot parse cell reference: " & cell)
        End Try

        ' Convert given Column char to row index [0..n]
        ' --------------------------------------------------------------------
        Dim colI As Integer
        ' Columns map to a zero-based field index, with Ascii yielding the character code: "C"
        ' gives 67-65=2.
        If column.Length = 1 Then
            colI = Ascii(column) - 65
        End If
        ' For two letters the result is 26 times the first letter's value plus the second letter's
        ' offset: "AA" gives 26*1+65-65=26 and "AZ" gives 26+90-65=51. Columns of three or more
        ' letters match neither branch and leave colI at 0.
        If column.Length = 2 Then
            colI = CSafeInt((((26 * (Ascii(CStr(column(0))) - 64)) + Ascii(CStr(column(1)))) - 65))
        End If


        Dim cellval As Object = Nothing

        ' The file is opened read-only. The nested Using blocks close the reader and the stream
        ' even when one of the argument checks below throws.
        Using stream As FileStream = File.Open(xlsfile, FileMode.Open, FileAccess.Read)
            Using excelReader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream, conf)

                ' Check if the sheet name exists
                While sheetname <> ""
                    Dim goexit As Boolean = True
                    If IsInteger(sheetname) Then
                        If currsheet = CInt(sheetname) Then
                            goexit = False ' Sheet index matched
                        End If
                    Else
                        If sheetname = excelReader.Name Then
                            goexit = False ' Sheet name matches
                        End If
                    End If
                    If goexit = False Then Exit While
                    ' Not found yet, go to next sheet
                    If excelReader.NextResult = False Then
                        Throw New ArgumentException("ExcelValue: Cannot find excel sheet: " & sheetname)
                    Else
                        currsheet += 1
                    End If
                End While

                ' Only the upper bound is checked against the selected sheet's RowCount. Row 0
                ' passes this check but never equals rowUsed, so it yields the empty string.
                If rowindex > excelReader.RowCount Then
                    Throw New ArgumentException("ExcelValue: Row index is out of range: " & rowindex)
                End If

                ' Cycle all rows and extract cell value
                Dim rowUsed As Integer = 0
                ' Every row of the sheet is read, even after the target row. The column check
                ' therefore applies to each row read, before and after the target.
                While excelReader.Read()
                    rowUsed = rowUsed + 1

                    ' Column Ref. is out of range
                    If excelReader.FieldCount <= colI Then
                        Throw New ArgumentException("ExcelValue: Column reference is out of range: " & column)
                    End If

                    ' If requested row ref. then pick the cell value
                    If (rowUsed = rowindex) Then
                        cellval = excelReader.GetValue(colI)
                    End If
                End While
            End Using
        End Using

        ' cellval stays Nothing when the target row was never reached or the reader returned
        ' Nothing for the cell, and both cases give an empty string value.
        If cellval Is Nothing Then Return FMValue.EmptyString()
        Return FMValue.FromDotNetObject(cellval)

    End Function


    <Description("Read a cell range from Excel, range example: [ A1, mysheet!C5:D12, 2!F1:F8, $AA$12:$BB$20 ] Options: (PASSWORD=xxx)")> <Category("Query/Excel")> <LicenseLevel(2)>
    Public Shared Function ExcelRange(ByVal xlsfile As String, ByVal range As String, Optional ByVal options As String = "", Optional ByVal env As FMRuntimeEnv = Nothing) As String()()
        ResolveFile(xlsfile, env)

        Dim conf As New ExcelReaderConfiguration  ' Mode by default read all columns 

        ' Open Password protected XLS ?
        '---------------------------------------------------------------------------------
        Dim pass As String = ""
        If DecodeTagInString(options, "(PASSWORD=", pass) Then
            pass = SmartAutoDecrypt(pass)
            conf.Password = pass
        End If

        ' Exact Sheet name required ?
        '---------------------------------------------------------------------------------
        Dim sheetname As String = ""
        Dim currsheet As Integer = 1
        ' The sheet prefix is handled as in ExcelValue. A colon is then required, so a single cell
        ' needs the form A1:A1.
        If range.Contains("!") Then
            sheetname = range.Split("!".ToCharArray)(0)
            range = range.Split("!".ToCharArray)(1)
        End If
        If range.Contains(":") = False Then
            Throw New ArgumentException("ExcelRange: range must have the format [sheet!]Cellfrom:cellto, i.e. A1:C5")
        End If

        ' Get Cell Address
        '---------------------------------------------------------------------------------
        Dim match As Match = Regex.Match(range, "[$]?(?<col1>[A-Z]+)[$]?(?<row1>\d+):[$]?(?<col2>[A-Z]+)[$]?(?<row2>\d+)", RegexOptions.IgnoreCase)

        Dim rowindex1 As Integer
        Dim column1 As String
        Dim rowindex2 As Integer
        Dim column2 As String

        Try
            rowindex1 = CSafeInt(match.Groups("row1").Value)
            column1 = match.Groups("col1").ToString.ToUpperInvariant
            rowindex2 = CSafeInt(match.Groups("row2").Value)
            column2 = match.Groups("col2").ToString.ToUpperInvariant
        Catch
            Throw New ArgumentException("ExcelRange: Cannot parse range reference: " & range)
        End Try

        ' Convert given Column char to row index [0..n]
        ' --------------------------------------------------------------------
        Dim colI1 As Integer
        If column1.Length = 1 Then
            colI1 = Ascii(column1) - 65
        End If
        If column1.Length = 2 Then
            colI1 = CSafeInt((((26 * (Ascii(CStr(column1(0))) - 64)) + Ascii(CStr(column1(1)))) - 65))
        End If
        Dim colI2 As Integer
        If column2.Length = 1 Then
            colI2 = Ascii(column2) - 65
        End If
        If column2.Length = 2 Then
            colI2 = CSafeInt((((26 * (Ascii(CStr(column2(0))) - 64)) + Ascii(CStr(column2(1)))) - 65))
        End If


        ' Each kept row becomes one string array, and the list becomes the jagged result.
        Dim tmpList As New List(Of String())()

        Using stream As FileStream = File.Open(xlsfile, FileMode.Open, FileAccess.Read)
            Using excelReader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream, conf)

                ' Check if the sheet name exists
                While sheetname <> ""
                    Dim goexit As Boolean = True
                    If IsInteger(sheetname) Then
                        If currsheet = CInt(sheetname) Then
                            goexit = False ' Sheet index matched
                        End If
                    Else
                        If sheetname = excelReader.Name Then
                            goexit = False ' Sheet name matches
                        End If
                    End If
                    If goexit = False Then Exit While
                    ' Not found yet, go to next sheet
                    If excelReader.NextResult = False Then
                        Throw New ArgumentException("ExcelRange: Cannot find excel sheet: " & sheetname)
                    Else
                        currsheet += 1
                    End If
                End While

                ' The end row is checked only against the start row. An end past the sheet's last
                ' row just stops at the last row.
                If rowindex1 > excelReader.RowCount Then
                    Throw New ArgumentException("ExcelRange: Row start index is out of range: " & rowindex1)
                End If
                If rowindex2 < rowindex1 Then
                    Throw New ArgumentException("ExcelRange: Row end is lower than row start: " & rowindex2 & " < " & rowindex1)
                End If

                ' Cycle all rows and extract cell value
                Dim rowUsed As Integer = 0
                ' Rows are counted from 1 across the whole sheet, and the column checks run on
                ' every row read.
                While excelReader.Read()
                    rowUsed = rowUsed + 1

                    ' Column Ref. is out of range
                    If excelReader.FieldCount <= colI1 Then
                        Throw New ArgumentException("ExcelValue: Column start reference is out of range: " & column1)
                    End If
                    If excelReader.FieldCount <= colI2 Then
                        Throw New ArgumentException("ExcelValue: Column end reference is out of range: " & column2)
                    End If

                    ' If requested row ref. then pick the cell value
                    If rowUsed >= rowindex1 And rowUsed <= rowindex2 Then
                        Dim lst As New List(Of String)()
                        ' When the end column is left of the start column the loop does not run,
                        ' and the empty row is then skipped below, so the result has no rows.
                        For i As Integer = colI1 To colI2
                            Dim cellval As Object = excelReader.GetValue(i)
                            ' Numbers go through DblToStr and all other values through CStr, so
                            ' every cell comes back as text.
                            If TypeOf cellval Is Double Then
                                lst.Add(DblToStr(CDbl(cellval)))
                            Else
                                lst.Add(CStr(cellval))
                            End If
                        Next

                        ' Rows whose cells are all blank are dropped, so output positions don't
                        ' map to sheet rows: A1:B3 with row 2 empty returns two arrays.
                        If lst.All(Function(x) String.IsNullOrWhiteSpace(x)) = True Then
                            Continue While ' Skip empty rows
                        End If

                        tmpList.Add(lst.ToArray)
                    End If

                End While
            End Using
        End Using

        ' Each inner array holds colI2-colI1+1 strings.
        Return tmpList.ToArray
    End Function


    <Description("Read an excel file and report a table with sheet name in first column and max range on second column. I.e.: [ 'mysheet' , 'C5:D12' ] Options: (PASSWORD=xxx)")> <Category("Query/Excel")> <LicenseLevel(2)>
    Public Shared Function ExcelInfo(ByVal xlsfile As String, Optional ByVal options As String = "", Optional ByVal env As FMRuntimeEnv = Nothing) As String()()
        ResolveFile(xlsfile, env)

        Dim conf As New ExcelReaderConfiguration  ' Mode by default read all columns 

        ' Open Password protected XLS ?
        '---------------------------------------------------------------------------------
        Dim pass As String = ""
        ' The password is prepared as in the other Excel readers.
        If DecodeTagInString(options, "(PASSWORD=", pass) Then
            pass = SmartAutoDecrypt(pass)
            conf.Password = pass
        End If

        ' Only this function checks existence and locking itself, after ResolveFile, before
        ' opening the file.
        If FileExist(xlsfile) = False Then
            Throw New FileNotFoundException("Excel file not found.")
        End If
        If IsFileLocked(xlsfile, 1000) Then
            Throw New FileNotFoundException("Excel file is locked by another application.")
        End If

        Dim tmp As New List(Of String())

        Using stream As FileStream = File.Open(xlsfile, FileMode.Open, FileAccess.Read)
            Using excelReader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream, conf)

                ' Do...Loop While reports the first sheet before NextResult is first called, then
                ' one entry per further sheet.
                Do
                    Dim sheetname As String = excelReader.Name
                    Dim rows As Integer = excelReader.RowCount
                    Dim cols As Integer = excelReader.FieldCount

                    ' Max column index to field character
                    Dim colfield As Integer = 0
                    Dim colchar As String = String.Empty
                    ' The column count becomes letters: 28 gives colfield 1 and cols 2, so "AB",
                    ' while 52 stops at colfield 1 and cols 26, so "AZ".
                    While cols > 26
                        colfield = colfield + 1
                        cols = cols - 26
                    End While
                    colchar = Chr(cols + 64)
                    If colfield > 0 Then
                        colchar = Chr(colfield + 64) & colchar
                    End If


                    ' Extents always start at A1, and rows is the sheet's RowCount, giving values
                    ' such as "A1:AB10".
                    Dim range As String = "A1:" & colchar + rows.ToString()
                    tmp.Add(New String() {sheetname, range})
                Loop While excelReader.NextResult()
            End Using
        End Using

        Return tmp.ToArray()


    End Function

    '#############################################################################################################
    ' SYSTEM  ROUTINES
    '#############################################################################################################

    <Description("Returns the TEMP special folder")> <Category("System")> <LicenseLevel(1)>
    Public Shared Function TempPath() As String
        ' The temp folder path is returned through ValidateDir.
        Return ValidateDir(System.IO.Path.GetTempPath())
    End Function

    <Description("Returns the DESKTOP special folder")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function DesktopPath() As String
        Return ValidateDir(My.Computer.FileSystem.SpecialDirectories.Desktop())
    End Function

    <Description("Returns the value of the given environment variable")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function Environ(env As String) As String
        ' An unset variable gives "", and so does any exception, such as the one from a Nothing
        ' name.
        Try
            Dim envp As String = System.Environment.GetEnvironmentVariable(env)
            If envp Is Nothing Then Return ""
            Return envp
        Catch ex As Exception
            Return ""
        End Try
    End Function

    <Description("Returns the total width extension of the local screen in pixel")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function ScreenSizeX() As Integer
        ' WorkingArea of the primary screen only is used, which excludes areas such as the
        ' taskbar, and other monitors are ignored.
        Return System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
    End Function


    <Description("Returns the total height extension of the local screen in pixel")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function ScreenSizeY() As Integer
        Return System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
    End Function


    <Description("Returns the name of the computer where process is executed")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function ComputerName() As String
        Return System.Environment.MachineName
    End Function


    <Description("Returns the logon name of the user that executed this process")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function UserName() As String
        Return System.Environment.UserName
    End Function


    <Description("Returns the logon domain of the user that executed this process")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function DomainName() As String
        Return System.Environment.UserDomainName
    End Function


    <Description("Returns the name of the user identity that executed this process")> <Category("System")> <LicenseLevel(1)>
    Public Shared Function UserIdentity() As String
        ' The Windows identity name is trimmed before it is returned.
        Return System.Security.Principal.WindowsIdentity.GetCurrent().Name.Trim()
    End Function


    <Description("Returns true if the process is running under system administrator privileges")> <Category("System")> <LicenseLevel(1)>
    Public Shared Function IsAdministrator() As Boolean
        ' This checks whether the current Windows identity is in the built-in Administrators role.
        Dim identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim principal As New System.Security.Principal.WindowsPrincipal(identity)
        Return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function


    <Description("Returns if the variable is uninitialized, use IsEmptyStruct for structures")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function IsEmpty(ByVal variable As FMValue) As Boolean
        ' The empty-value and has-value tests are both delegated to FMValue.
        Return variable.IsEmpty
    End Function


    <Description("Returns if the variable contains value(s)")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function HasValue(ByVal variable As FMValue) As Boolean
        Return variable.HasValue
    End Function

    <Description("Returns the PID of the current running process executable")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function CurrentPID() As Integer
        Return Process.GetCurrentProcess().Id
    End Function


    <Description("Returns the EXE of the current running process")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function CurrentEXE() As String
        ' These three checks are delegated to SysUtility and return its answer unchanged.
        Return SysUtility.GetProcessExecutionFile
    End Function


    <Description("Returns if the current process is running in 64bit mode")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function IsRunning64bit() As Boolean
        Return SysUtility.IsRunning64bit
    End Function


    <Description("Returns if the current process have interactive desktop available")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function IsInteractive() As Boolean
        Return SysUtility.IsInteractive
    End Function


    <Description("Returns if a process is running using it's task manager PID")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function IsProcessRunning(ByVal PID As Integer) As Boolean
        Try
            ' GetProcessById throws when no process has that PID, and HasExited can throw when the
            ' process cannot be queried. Both cases end in False, and Using releases the process
            ' handle.
            Using prc As Process = Process.GetProcessById(PID)
                If prc Is Nothing Then Return False
                If prc.HasExited = False Then
                    Return True
                End If
            End Using
        Catch ex As Exception
            ' Any error means no process
        End Try
        Return False
    End Function


    <Description("Returns if a process is running using it's task manager name")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function IsProcessRunningByName(exename As String) As Boolean
        Try
            ' True when at least one process has the given name. Any exception jumps to the label
            ' and returns False.
            Return IIf((RDBasicFunctions.GetProcessPIDS(exename).Length > 0), True, False)
        Catch
            GoTo err_label
        End Try
        Exit Function
err_label:
        Return False
    End Function


    <Description("Returns all PIDS of running process instances filtered by name")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function GetProcessPIDS(ByVal ProcessName As String) As Integer()
        ' GetProcessesByName takes the name without extension, so "notepad.exe" becomes "notepad".
        ' Replace removes every occurrence of ".exe" in the name.
        ProcessName = Replace(ProcessName, ".exe", "")
        Dim pidList As New List(Of Integer)

        Dim processes As Process() = Process.GetProcessesByName(ProcessName)
        For Each prc As Process In processes
            pidList.Add(prc.Id)
            ' Each Process is disposed once its Id is read, so the array is a snapshot of the IDs
            ' only.
            prc.Dispose()
        Next
        Return pidList.ToArray
    End Function


    <Description("Returns if the current OS have 64bit architecture")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function Is64bitOS() As Boolean
        ' The first processor's identifier is read from HKLM. A missing value gives False, and any
        ' value not containing "x86" counts as 64-bit.
        Dim pid = GardeFen.VisualBasic.Utility.Registry.ReadSettingHKLM("Hardware\Description\System\CentralProcessor\0", "Identifier", "")
        If pid = "" Then Return False
        Return Not pid.Contains("x86")
    End Function


    <Description("Returns the current OS version identifier")> <Category("System")> <LicenseLevel(2)>
    Public Shared Function OSVersion() As String
        Return System.Environment.OSVersion.VersionString
    End Function


    <Description("Returns the current OS language identifier")> <Category("System")> <LicenseLevel(1)>
    Public Shared Function OSLanguage() As String
        ' This uses the UI culture installed with the OS, not the current user's culture, as its
        ' two-letter ISO code.
        Return System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName()
    End Function

End Class
